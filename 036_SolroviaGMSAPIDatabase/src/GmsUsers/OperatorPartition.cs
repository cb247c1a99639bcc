/*
 * Loads an operator's partitioning setup from the database and packs it into one PartitioningInfo.
 * A single connection runs a chain of queries. It reads the operator's site group and its site
 * ranges, then the reader, time zone, card type and card group numbers from PartitionUsers, then
 * one list for each of those group numbers that is non-zero. Each list is gathered in an ArrayList
 * and copied into a typed array only when it has entries, so an empty list stays null. The info
 * object is built even on failure, from whatever had been read.
 */
using System;
using System.Text;
using System.Data.SqlClient;
using System.Collections;
using System.Diagnostics;

using Solrovia.GMS_API.Partitioning;
using Solrovia.GMS_API.Database;

namespace Solrovia.GMS_API.Database.GmsUsers
{
	/// <summary>
	/// Summary description for OperatorPartition.
	/// </summary>
	public class OperatorPartition
	{
		public OperatorPartition()
		{}
		
		/// <summary>
		/// Returns true only when the operator row is found and no query throws. info is always
		/// assigned, so callers should check the result before trusting it.
		/// </summary>
		public static bool GetOperatorPartitioningConfig( int operatorID, out PartitioningInfo info )
		{
			bool bret = false;
			short[] sRanges = null;
			uint[] iCardnumberRanges = null;
			byte[] bTimegroups = null;
			byte[] bCardTypes = null;
			int[] iReaders = null;

			int nCardGroup = 0;
			int nTzoneGroup = 0;
			int nCardTypeGroup = 0;
			int nReaderGroup = 0;
			
			int nSiteGroup = 0;
			string sSiteGroupName = string.Empty;

			// READ SITE RANGES
			StringBuilder sqb = new StringBuilder();

			using (SqlConnection cn = Connection.GetConnection())
			{
				try
				{
					// Site groups are joined where GroupNo is one higher than the operator's
					// StartRange, so a StartRange of 0 pairs with group 1.
					sqb.AppendFormat( "select o.StartRange, sg.GroupName from Operators o join SITEGROUP sg on sg.GroupNo = o.StartRange+1 where OperatorNo={0}",
						operatorID) ;

					SqlDataReader dr = SqlDataAccess.ExecuteReader(cn, System.Data.CommandType.Text, sqb.ToString());					
					if ( dr.Read() )
					{							
						nSiteGroup = dr.GetInt16(0);
						sSiteGroupName = dr.GetString(1);
						dr.Close( );

						sqb.Length = 0;
						// Both sides are shifted up by one: the sitegroup filter uses
						// nSiteGroup+1, and each start and end site comes back plus one, so a
						// stored row 0..9 becomes the range 1..10.
						sqb.AppendFormat( "select startsite+1, endsite+1 from site_range where sitegroup={0} order by 1", nSiteGroup+1 ) ;

						dr = SqlDataAccess.ExecuteReader(cn, System.Data.CommandType.Text, sqb.ToString());
						ArrayList al = new ArrayList();
						while ( dr.Read() )
						{
							// Start and end are stored flat in pairs, so sRanges holds start0,
							// end0, start1, end1 and so on in start order. Parsing the text form
							// to Int16 throws for values beyond 32767, which sends control to the
							// outer catch.
							al.Add(Int16.Parse(dr.GetValue(0).ToString()));
							al.Add(Int16.Parse(dr.GetValue(1).ToString()));
						}
						dr.Close( );

						int nSize = al.Count;
						if (nSize > 0 )
						{
							sRanges = new short[nSize];
							al.CopyTo(sRanges);
						}
						al = null;

						// READ ReaderGroup, TimezoneGroup, CardTypeGroup and CardGroup
						sqb.Length = 0;
						sqb.Append( "select ReaderGroup, TZoneGroup, CardTypeGroup, CardGroup from PartitionUsers");
						sqb.AppendFormat( " where OperatorNo={0}", operatorID );
						dr = SqlDataAccess.ExecuteReader(cn, System.Data.CommandType.Text, sqb.ToString());
						// With no PartitionUsers row all four group numbers stay 0, so none of the
						// later lists are read.
						if ( dr.Read() )
						{
							nReaderGroup = dr.GetInt32(0);
							nTzoneGroup = dr.GetInt32(1);
							nCardTypeGroup = dr.GetInt32(2);
							nCardGroup = dr.GetInt32(3);
						}

						bret = true;
					}
					// Closes whichever reader is current: the PartitionUsers one after a hit, or
					// the first one when the operator was not found.
					dr.Close();

				    // GET READERS
					if ( nReaderGroup != 0 )
					{
						sqb.Length = 0;
						// Each reader is packed into one int as site times 256 plus reader number,
						// so site 3 reader 5 becomes 773. distinct drops repeats, and order by 1
						// sorts by the packed value.
						sqb.AppendFormat( "select distinct (siteno*256+readerno) from PartitionReaderscfg where groupid={0} order by 1", nReaderGroup );

						dr = SqlDataAccess.ExecuteReader(cn, System.Data.CommandType.Text, sqb.ToString());
						ArrayList al = new ArrayList();
						while ( dr.Read() )
							al.Add( dr.GetInt32(0) );
						dr.Close( );

						int nSize = al.Count;
						if (nSize != 0 )
						{
							iReaders = new int[nSize];
							al.CopyTo(iReaders);
						}
						al = null;
					}

				    // GET TZONE GROUPS
					if ( nTzoneGroup != 0 )
					{
						sqb.Length = 0;
						sqb.AppendFormat( "select TZoneNo from PartitionTimeGroupcfg where groupid={0} order by 1", nTzoneGroup );

						dr = SqlDataAccess.ExecuteReader(cn, System.Data.CommandType.Text, sqb.ToString());
						ArrayList al = new ArrayList();
						// GetByte needs TZoneNo to come back as a single byte column; any other
						// type throws and ends the whole read in the outer catch.
						while ( dr.Read() )
							al.Add(dr.GetByte(0));
						dr.Close( );

						int nSize = al.Count;
						if (nSize != 0 )
						{
							bTimegroups = new byte[nSize];
							al.CopyTo(bTimegroups);
						}
						al = null;
					}

				    // GET CARD TYPE RANGES		
					if ( nCardTypeGroup != 0 )
					{
						sqb.Length = 0;
						sqb.AppendFormat( "select StartGroup,EndGroup from PartitionCardTypecfg where groupid={0} order by 1", nCardTypeGroup );
						dr = SqlDataAccess.ExecuteReader(cn, System.Data.CommandType.Text, sqb.ToString());
						ArrayList al = new ArrayList();

						while ( dr.Read() )
						{
							// Card type ranges are kept flat as start, end pairs, like the site
							// ranges.
							al.Add(dr.GetByte(0));
							al.Add(dr.GetByte(1));
						}
						dr.Close( );

						int nSize = al.Count;
						if (nSize != 0 )
						{
							bCardTypes = new byte[nSize];
							al.CopyTo(bCardTypes);
						}
						al = null;
					}

					// GET CARD NUMBER RANGES
					if ( nCardGroup != 0 )
					{						
						sqb.Length = 0;
						sqb.AppendFormat( "select StartCard,EndCard from PartitionCardGroupcfg where groupid={0} order by 1", nCardGroup );
						dr = SqlDataAccess.ExecuteReader(cn, System.Data.CommandType.Text, sqb.ToString());
						ArrayList al = new ArrayList();

						while ( dr.Read() )
						{
							// A failure while reading a row is swallowed here, so the loop moves
							// on to the next row instead of reaching the outer catch.
							try
							{
								al.Add((uint)dr.GetInt32(0));
								al.Add((uint)dr.GetInt32(1));				
							}
							catch
							{}
						}
						dr.Close( );

						int nSize = al.Count;
						if (nSize != 0 )
						{
							iCardnumberRanges = new uint[nSize];
							al.CopyTo(iCardnumberRanges);
						}
						al = null;
					}

				}
				catch( Exception e )
				{
					Trace.WriteLine( "Exception in GetOperatorPartitioningConfig, " + e );
					bret = false;
				}
				finally
				{
					cn.Close( );
				}
			}

			info = new PartitioningInfo( sRanges, iReaders, bTimegroups, bCardTypes,
				iCardnumberRanges,
				sSiteGroupName );

			return bret;
		}
	}
}
