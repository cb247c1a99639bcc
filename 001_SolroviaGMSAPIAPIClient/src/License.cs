/*
 * Decides whether the GMS API may be used, returning Valid, Invalid or Expired. The caller is
 * taken to be the first stack frame outside ApiClient.dll. If that assembly's public key token
 * equals a fixed token and its strong-name signature verifies, the result is Valid without reading
 * any file. Otherwise the GMS license file is read line by line, and the first line that mentions
 * gmsapi and has an '=' decides the result. A failed file read, or no such line, gives Invalid.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Reflection;
using System.Diagnostics;
using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.Data.OperationResults;
using Solrovia.GMS_API.Files;


namespace Solrovia.GMS_API.APIClient
{
	public class License
	{
		public enum tGmsLicenseValidity
		{
			GmsLicenseValid,
			GmsLicenseInvalid,
			GmsLicenseExpired
		};

		[DllImport("mscoree.dll", CharSet=CharSet.Unicode)]
		static extern bool StrongNameSignatureVerificationEx(
			string wszFilePath, bool fForceVerification, ref bool pfWasVerified);

		/// <summary>
		/// Returns false if either array is null or the lengths differ; otherwise returns true only
		/// when every byte matches.
		/// </summary>
		static bool compareByteArrays (byte [] ba1, byte [] ba2 )
		{
			if ( ba1 == null  ||  ba2 == null )
				return false;

			if ( ba1.Length != ba2.Length )
				return false;

			for ( int i = 0; i < ba1.Length; i++ )
				if ( ba1 [ i ] != ba2 [ i ] )
					return false;

			return true;
		}

		public static tGmsLicenseValidity  CheckGmsLicence ()
		{      
			byte []							data;

			// A caller signed with the trusted key is always licensed
			Assembly		callerAssembly	= null;
			StackTrace		stackTrace		= new StackTrace ( true );
			for ( int i = 0; i < stackTrace.FrameCount; i++ )
			{
				StackFrame	frame	= stackTrace.GetFrame ( i );
				if ( frame.GetMethod ().Module.Name != "ApiClient.dll" )
				{
					callerAssembly	= frame.GetMethod ().Module.Assembly;
					break;
				}
			}

			byte []		callerToken		= callerAssembly.GetName ().GetPublicKeyToken ();
			byte []		trustedToken	= new byte [] { 0, 0, 0, 0, 0, 0, 0, 0 };	// trusted public key token (placeholder)
			if ( compareByteArrays ( callerToken, trustedToken ) )
			{
				bool	wasVerified	= false;
				// Both the return value and wasVerified must be true; a verification that was
				// skipped rather than performed leaves wasVerified false and falls through to the
				// file check.
				if ( StrongNameSignatureVerificationEx ( callerAssembly.Location, false, ref wasVerified ) && wasVerified )
					return tGmsLicenseValidity.GmsLicenseValid;
			}

			// Get flags from the GMS license file
			Solrovia.GMS_API.Files.GmsLicenseFile				licFile		= new GmsLicenseFile ();
			
			if ( licFile.RetrieveFileBytes ( DateTime.MinValue, out DateTime lastModTime, out data )
				!= eGmsFileOperationResult.GMS_RESULT__FILE_OPERATION_IS_SUCCESSFULL
				)
			{
				return tGmsLicenseValidity.GmsLicenseInvalid;
			}

			// -- read the file
			MemoryStream 	mstream = new MemoryStream ( data );
			TextReader 		tr = new StreamReader ( mstream );
			string			line;
			
			while ( ( line = tr.ReadLine () )	!= null )
			{
				// The match ignores case and may be anywhere in the line. The value after '=' is
				// lower-cased before its first character is tested, so "Y" and "yes" both give
				// Valid and "N" gives Invalid.
				if ( line.ToLower().Contains("gmsapi") )
				{
					int eq_pos = line.IndexOf("=");
					if(eq_pos==-1)
						continue;

					string slic_flag = line.Substring(eq_pos+1).ToLower();

					//check the full license
					if(slic_flag[0]=='y')
						return tGmsLicenseValidity.GmsLicenseValid;

					//the license is explicitly invalid
					if(slic_flag[0]=='n')
						return tGmsLicenseValidity.GmsLicenseInvalid;

					//let's see if we're deling with a temp license or what
					string sExpDate	= line.Substring (eq_pos+1);
					// Any other value is read as day/month/year split on '/': tokens[0] is the
					// day, tokens[1] the month, tokens[2] the year. A date on or after today gives
					// Valid, an earlier one Expired.
					string [] tokens = sExpDate.Split('/');
					DateTime dt = new DateTime ( int.Parse ( tokens [ 2 ] ), int.Parse ( tokens [ 1 ] ), int.Parse ( tokens [ 0 ] ), 0, 0, 0 );

					//compare to the today date
					int res = DateTime.Compare(dt,DateTime.Today);
					if(res>=0)
						return tGmsLicenseValidity.GmsLicenseValid;
					else
						return tGmsLicenseValidity.GmsLicenseExpired;


				}
			}

			return tGmsLicenseValidity.GmsLicenseInvalid;
		}

	}
}
