/*
 * Packs 4-bit privilege values two per byte and reads them back by nibble index. The constructors
 * copy uint, ushort or byte arrays into the byte store in little-endian order. concat appends
 * another instance's bytes, so its nibbles follow on after this one's.
 */
using System;

namespace Solrovia.GMS_API.Operators
{
	[Serializable] internal class ArrayOfNibbles
	{
		private byte[] bytes;

		public byte this[int index]
		{
			get
			{
				if( index > ( bytes.Length*2 - 1 ) )
					throw new ApplicationException( "invalid argument" );
				byte a = bytes[ index / 2 ];
				// Even indexes take the low nibble and odd indexes the high one: for byte 0x5A at
				// position 2, index 4 gives 0xA and index 5 gives 0x5.
				if( index%2 == 1 )
					return (byte)((a & (uint)0xF0) >> 4);
				else
					return (byte)(a & (uint)0x0F);
			}
		}

		public void concat( ArrayOfNibbles other )
		{
			byte[] c = new byte[bytes.Length + other.bytes.Length];
			bytes.CopyTo( c, 0 );
			other.bytes.CopyTo( c, bytes.Length );
			bytes = c;
		}
		public ArrayOfNibbles( uint[] v )
		{
			bytes = new byte[v.Length*4];
			int j = 0;
			for( int i=0; i<v.Length; i++ )
			{
				bytes[j++] = (byte)v[i] ;
				bytes[j++] = (byte)(v[i] >> 8) ;
				bytes[j++] = (byte)(v[i] >> 16) ;
				bytes[j++] = (byte)(v[i] >> 24) ;
			}
		}
		public ArrayOfNibbles( ushort[] v )
		{
			bytes = new byte[v.Length*2];
			int j = 0;
			for( int i=0; i<v.Length; i++ )
			{
				bytes[j++] = (byte)v[i] ;
				bytes[j++] = (byte)(v[i] >> 8) ;
			}
		}
		public ArrayOfNibbles( byte[] v )
		{
			bytes = new byte[v.Length];
			int j = 0;
			for( int i=0; i<v.Length; i++ )
			{
				bytes[j++] = v[i] ;
			}
		}
	}
}
