/*
 * Reads card and cardholder records from the access-control database and turns them into API
 * objects. CardEncoded converts a CardUniqueID to and from the 16-character hexadecimal key that
 * the card tables store, and every query here except GetLastAccessInfo finds its rows by that key.
 * CardholderAndCardInfo sends SQL text through SqlDataAccess, usually on a connection from
 * Connection.GetConnection that is closed in a finally block. GetCardAccessInfo also fills a
 * caller-owned dictionary with the access sets of neighbouring cards so that later lookups can be
 * served from it. Most methods trace or swallow errors and report them by returning null, false or
 * an unfilled object.
 */
using System;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using Solrovia.GMS_API;
using Solrovia.GMS_API.AccessControl;
using Solrovia.GMS_API.AccessControl.Cardholder;
using Solrovia.GMS_API.AccessControl.AccessCard;
using Solrovia.GMS_API.Utilities;
using System.Collections.Generic;

namespace Solrovia.GMS_API.Database.CardAccess
{

	// Encoded card number helper class
	class CardEncoded
	{
	// encode between CardUniqueID and string
        public static string ToString(CardUniqueID id)
		{            
            // The key is 10 hex digits of CardCode, then 2 of IssueNo, then 4 of Facility, in
            // upper case because of the X specifier: CardCode 0x1234, IssueNo 5 and Facility 0x10
            // give 0000001234050010.
            return string.Format("{0}{1}{2}", id.CardCode.ToString("X10"), id.IssueNo.ToString("X2"), id.Facility.ToString("X4"));
		}
		
        public static CardUniqueID ToCardID(string encoded)
		{
            // Parsing skips the first two characters of the 10-digit code field and reads the
            // remaining 8, which hold any 32-bit value; for 0000001234050010 it reads 00001234, 05
            // and 0010. A hex value above 7FFFFFFF parses to a negative int, and the cast back to
            // uint restores the same bits. Input shorter than 16 characters throws from Substring.
            int cardcode = int.Parse(encoded.Substring(2, 8), System.Globalization.NumberStyles.AllowHexSpecifier);
            int issueno = int.Parse(encoded.Substring(10, 2), System.Globalization.NumberStyles.AllowHexSpecifier);
            int facility = int.Parse(encoded.Substring(12, 4), System.Globalization.NumberStyles.AllowHexSpecifier);
            return new CardUniqueID((uint)cardcode, (byte)issueno, (ushort)facility);
		}
	}
	

	/// <summary>
	/// Summary description for CardholderAndCardInfo.
	/// </summary>
    public sealed class CardholderAndCardInfo
    {

        /// <summary>
        /// Any exception, whether from turning the string into a CardUniqueID or from the lookup,
        /// is swallowed and yields null, the same result as an unknown card.
        /// </summary>
        public static CardInfo GetCardInfo(String cardnumber)
        {
            CardInfo cardinfo=null;
            try
            {
              CardUniqueID id = new CardUniqueID(cardnumber);
              cardinfo=GetCardInfo(id);
            }
            catch
            {
            }
            return cardinfo;
        }

        /// <summary>
        /// Get All Cards Access Information 
        /// </summary>
        public static ReadersAndFloorsAccess GetCardAccessInfo(CardUniqueID cardId, bool bOrderForward, bool bPermanent, 
            bool bTemporary, Dictionary<string, ReadersAndFloorsAccess> accessInfoCache, int accessInfoCache_size)
        {
            ReadersAndFloorsAccess accessInfo = null;
            StringBuilder sb = new StringBuilder();
            string cardNumber = CardEncoded.ToString(cardId);

            // For permanent access this block loads a whole page of cards around cardId into
            // accessInfoCache, and then takes cardId's entry from the cache.
            if (bPermanent)
            {
                // The inner query picks up to accessInfoCache_size distinct card numbers, starting
                // at cardId and moving up (forward) or down (backward). The outer query returns
                // every access row of those cards sorted by card number, and the grouping loop
                // below depends on that order. With size 3 going backward from card C, the three
                // nearest numbers at or below C are chosen, but they are still read in ascending
                // order.
                sb.AppendFormat("select c.cardnumber, c.gagno, c.fagno from cardaccessinfo c where CardNumber in (select top {0} CardNumber from cardaccessinfo c ", accessInfoCache_size);
                if (bOrderForward)
                    sb.AppendFormat("where c.cardnumber >= '{0}' group by cardnumber order by 1)", cardNumber);
                else
                    sb.AppendFormat("where c.cardnumber <= '{0}' group by cardnumber order by 1 desc)", cardNumber);
                sb.Append(" order by c.cardnumber");


                using (SqlConnection conn = Connection.GetConnection())
                {
                    try
                    {
                        SqlDataReader reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, sb.ToString());
                        // jj is the slot index within the current card's set, and cardnum holds
                        // the card number of the previous row.
                        int jj = 0;
                        string cardnum = null;
                        while (reader.Read())
                        {
                            if (jj == 0)
                            {
                                accessInfo = new ReadersAndFloorsAccess();
                            }
                            else
                            {
                                // A change of card number ends the previous card's group: its set
                                // is stored under its upper-cased number and a new set starts at
                                // slot 0. Rows for A, A, B give A slots 0 and 1 and give B slot 0.
                                if (cardnum != reader.GetValue(0).ToString())
                                {

                                    accessInfoCache[cardnum.ToUpper()] = accessInfo;
                                    accessInfo = new Solrovia.GMS_API.AccessControl.AccessCard.ReadersAndFloorsAccess();
                                    jj = 0;
                                }
                            }
                            accessInfo.SetGagPassport(jj, new Passport((Passport)int.Parse(reader.GetValue(1).ToString())));
                            accessInfo.SetFagPassport(jj, new Passport((Passport)int.Parse(reader.GetValue(2).ToString())));
                            cardnum = reader.GetValue(0).ToString();
                            jj++;

                        }

                        // The last group has no following row to end it, so it is stored here;
                        // when there were no rows, accessInfo is still null and nothing is stored.
                        if (accessInfo != null)
                            accessInfoCache[cardnum.ToUpper()] = accessInfo;

                        reader.Close();
                        reader = null;
                    }
                    catch (Exception e)
                    {
                        GmsAppDatabaseTrace.trace(e.ToString());
                        // Clearing accessInfo has no lasting effect on this path, because the
                        // cache lookup below sets the result again; entries stored before the
                        // failure stay in the cache.
                        accessInfo = null;
                    }
                    finally
                    {
                        conn.Close();
                    }
                }

                //Now get the object
                if (accessInfoCache.ContainsKey(cardNumber.ToUpper()))
                {
                    // The result comes from the cache rather than from the rows just read, so a
                    // card cached by an earlier call is returned even when this query failed or
                    // did not include it. The X format already makes cardNumber upper case, so
                    // both lookups use the same key. The caller receives the result of Clone, not
                    // the cached instance.
                    accessInfo = (ReadersAndFloorsAccess)accessInfoCache[cardNumber].Clone();
                }
                else
                    accessInfo = null;
            }



            // Temporary rows for this one card are added to the set from the permanent step, or to
            // a new set when that step produced none. An exception here discards the whole result,
            // the permanent part included.
            if (bTemporary)
            {
                sb.Remove(0, sb.Length);
                sb.Append("select c.gagno, c.fagno, c.startday, c.endday from tempcardaccessinfo c ");
                // The key is encoded again in the same format as cardNumber above.
                sb.AppendFormat("where c.cardnumber='{0}'", CardEncoded.ToString(cardId));
                using (SqlConnection conn = Connection.GetConnection())
                {
                    try
                    {
                        SqlDataReader reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, sb.ToString());
                        int ii = 0;
                        while (reader.Read())
                        {
                            // A new set is created only on the first row, and only when the
                            // permanent step left accessInfo null.
                            if (accessInfo == null && ii == 0) accessInfo = new ReadersAndFloorsAccess();
                            accessInfo.SetTempGagPassport(ii, new Passport((Passport)int.Parse(reader.GetValue(0).ToString())));
                            accessInfo.SetTempFagPassport(ii, new Passport((Passport)int.Parse(reader.GetValue(1).ToString())));
                            accessInfo.SetStartTempDate(ii, new GmsDateTime((long)int.Parse(reader.GetValue(2).ToString())));
                            accessInfo.SetEndTempDate(ii, new GmsDateTime((long)int.Parse(reader.GetValue(3).ToString())));
                            accessInfo.SetEndTempDateAllowZero(ii, true);
                            ii++;
                        }
                        reader.Close();
                        reader = null;
                    }
                    catch (Exception exc)
                    {
                        GmsAppDatabaseTrace.trace(exc.ToString());
                        accessInfo = null;
                    }
                    finally
                    {
                        conn.Close();
                    }
                }
            }
            // Returns null when neither flag is set, when no rows matched, or after a failure in
            // the temporary step.
            return accessInfo;
        }

        /// <summary>
        /// Get All Cards Information 
        /// </summary>
        public static CardInfo GetCardInfo(CardUniqueID id)
        {
            // Three queries share one connection: first the card row, then, only if it exists, its
            // permanent access rows and its temporary access rows. foundCard gates the last two; a
            // missing card or any exception returns null.
            bool foundCard = false;
            CardInfo cardinfo = new CardInfo(id);
            StringBuilder sb = new StringBuilder();
            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    // fn_varbintohexstr renders the binary PIN as a hex string starting with 0x;
                    // taking from character 3 drops that prefix and keeps up to 16 hex digits.
                    sb.Append("select substring(convert(varchar(19),master.dbo.fn_varbintohexstr(c.PIN)),3,16),");
                    sb.Append("substring(convert(varchar(19),master.dbo.fn_varbintohexstr(c.DuressPIN)),3,16),");
                    // c.Flags1&0xf keeps the low four bits of Flags1, which serve as the user type
                    // id (column 9) and as the join key to CardUserTypes; Flags1 of 0x23 gives 3.
                    sb.Append("c.Flags1, c.Flags2,c.CardType, t.Name, c.Status, s.Name, c.CardSrNo, c.Flags1&0xf, u.Name,");
                    sb.Append("c.ValidDateFrom, c.ValidDateTo, ");
                    sb.Append("d.ModOperator, d.ModDate, d.ModTime ");
                    // Left outer joins keep the card row when a status, type, user type or detail
                    // row is missing; the missing names come back as DBNull, whose ToString is an
                    // empty string.
                    sb.Append("from cardinfo c left outer join CardStatusTypes s on c.status=s.Id ");
                    sb.Append("left outer join CardUserTypes u on (c.flags1&0xf)=u.Id ");
                    sb.Append("left outer join CardTypes t on c.cardtype=t.Id ");
                    sb.Append("left outer join Carddetail d on c.cardnumber=d.cardnumber ");
                    sb.AppendFormat("where c.cardnumber='{0}'", CardEncoded.ToString(id));
                    SqlDataReader reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, sb.ToString());
                    if (reader.Read())
                    {
                        foundCard = true;
                        cardinfo.PIN = reader.GetValue(0).ToString();
                        cardinfo.DuressPIN = reader.GetValue(1).ToString();
						cardinfo.UserFlags = new CardUserFlags(int.Parse(reader.GetValue(2).ToString()),int.Parse(reader.GetValue(3).ToString()));
						cardinfo.CardType = new NamedID(NamedIDType.BOLT_CARD_TYPES,int.Parse(reader.GetValue(4).ToString()),reader.GetValue(5).ToString());
                        cardinfo.CardStatus = new CardStatusType((CardStatusType.tReservedStatusIDs)int.Parse(reader.GetValue(6).ToString()), reader.GetValue(7).ToString());
                        // The (int) unbox needs the serial number column to arrive as a boxed int;
                        // any other type throws and the method returns null.
                        cardinfo.PrintedNo = (uint)(int)reader.GetValue(8);
						cardinfo.UserType = new NamedID(NamedIDType.CARD_USER_TYPES,int.Parse(reader.GetValue(9).ToString()),reader.GetValue(10).ToString());
                        cardinfo.ValidFrom = new GmsDateTime((long)int.Parse(reader.GetValue(11).ToString()));
                        cardinfo.ValidTill = new GmsDateTime((long)int.Parse(reader.GetValue(12).ToString()));
                        cardinfo.ValidTill.AllowZero = true;
                        cardinfo.LastModifiedBy = reader.GetValue(13).ToString();
                        // The modification date and time come from two separate integer columns
                        // that GmsDateTime combines.
                        cardinfo.LastModifiedAt = new GmsDateTime(int.Parse(reader.GetValue(14).ToString()),int.Parse(reader.GetValue(15).ToString()));
                    }
                    reader.Close();
                    reader = null;
                    if (foundCard)
                    {
                        //get access information
                        sb.Remove(0, sb.Length);
                        // Group names are joined in so that each Passport carries both its number
                        // and its name.
                        sb.Append("select c.gagno, g.name, c.fagno, f.name from cardaccessinfo c ");
                        sb.Append("left outer join globalaccessgroup g on c.gagno=g.gagno ");
                        sb.Append("left outer join fat f on c.fagno=f.fatno ");
                        sb.AppendFormat("where c.cardnumber='{0}'", CardEncoded.ToString(id));
                        reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, sb.ToString());
                        int ii = 0;
                        while (reader.Read())
                        {
                            // Access is created here when there is at least one permanent row.
                            if (ii == 0) cardinfo.Access = new ReadersAndFloorsAccess();
                            cardinfo.Access.SetGagPassport(ii, new Passport(int.Parse(reader.GetValue(0).ToString()), reader.GetValue(1).ToString()));
                            cardinfo.Access.SetFagPassport(ii, new Passport(int.Parse(reader.GetValue(2).ToString()), reader.GetValue(3).ToString()));
                            ii++;
                        }
                        reader.Close();
                        reader = null;
                        sb.Remove(0, sb.Length);
                        sb.Append("select c.gagno, g.name, c.fagno, f.name, c.startday, c.endday from tempcardaccessinfo c ");
                        sb.Append("left outer join globalaccessgroup g on c.gagno=g.gagno ");
                        sb.Append("left outer join fat f on c.fagno=f.fatno ");
                        sb.AppendFormat("where c.cardnumber='{0}'", CardEncoded.ToString(id));
                        reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, sb.ToString());
                        // Temporary slots are numbered from 0 again, separately from the permanent
                        // slots.
                        ii = 0;
                        while (reader.Read())
                        {
                            // This reuses Access from the permanent query, or creates it when
                            // the card has only temporary rows.
                            if (cardinfo.Access == null) cardinfo.Access = new ReadersAndFloorsAccess();
                            cardinfo.Access.SetTempGagPassport(ii, new Passport(int.Parse(reader.GetValue(0).ToString()), reader.GetValue(1).ToString()));
                            cardinfo.Access.SetTempFagPassport(ii, new Passport(int.Parse(reader.GetValue(2).ToString()), reader.GetValue(3).ToString()));
                            // A NULL start or end day becomes 0 instead of failing the parse.
                            cardinfo.Access.SetStartTempDate(ii, new GmsDateTime(reader.GetValue(4) == System.DBNull.Value ? 0: (long)int.Parse(reader.GetValue(4).ToString())));
                            cardinfo.Access.SetEndTempDate(ii, new GmsDateTime(reader.GetValue(5) == System.DBNull.Value ? 0: (long)int.Parse(reader.GetValue(5).ToString())));
                            cardinfo.Access.SetEndTempDateAllowZero(ii, true);
                            ii++;
                        }
                        reader.Close();
                        reader = null;
                    }
                    else
                    {
                        cardinfo = null;
                    }
                }
                catch (Exception e)
                {
                    GmsAppDatabaseTrace.trace(e.ToString());
                    cardinfo = null;
                }
                finally
                {
                    conn.Close();
                }
            }
            return cardinfo;
        }


        /// <summary>
        /// Counts the rows that have the encoded key; only a count of exactly one gives true, so
        /// zero rows, duplicate rows and a failed query all give false.
        /// </summary>
        public static bool CheckCardInfo(CardUniqueID id)
        {
            int ret = 0;
            StringBuilder sb = new StringBuilder();
            sb.AppendFormat("select COUNT(*) from cardinfo where cardnumber='{0}'", CardEncoded.ToString(id));
            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    // The (int) unbox matches COUNT(*), which SQL Server returns as int.
                    ret = (int)SqlDataAccess.ExecuteScalar(conn, CommandType.Text, sb.ToString());
                }
                catch (Exception e)
                {
                    GmsAppDatabaseTrace.trace(e.ToString());
                }
                finally
                {
                    conn.Close();
                }
            }

            return ret == 1;


        }

        /// <summary>
        /// Exceptions from the CardUniqueID constructor are not caught here, unlike in
        /// GetCardInfo(string).
        /// </summary>
        public static CardholderInfo GetCardHolderInfo(string cardnumber)
        {
            CardUniqueID id = new CardUniqueID(cardnumber);
            return GetCardHolderInfo(id);
        }

        public static CardholderInfo GetCardHolderInfo(CardholderID CardId)
        {
            return GetCardHolderInfo(CardId.CardID);              
        }



        /// <summary>
        /// Always returns a CardholderInfo. When no detail row exists the caller gets the object as
        /// constructed, and an exception part way through leaves only the fields set so far,
        /// because the catch swallows it.
        /// </summary>
        private static CardholderInfo GetCardHolderInfo(CardUniqueID CardId)
        {
            CardholderInfo cname = new CardholderInfo();
            StringBuilder sb = new StringBuilder();
            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    // The reads below rely on column order: positions 0 to 18 are fixed fields,
                    // and every column from 19 on is a user field in order.
                    sb.Append("select lastname, firstname, midlename, dob, personalId, title, t.Name,");
                    sb.Append("Dept, d.Name,");
                    sb.Append("Street, City, State, Zip, HomePhone, OfficePhone, PhoneExt,");
                    sb.Append("ModOperator, ModDate, ModTime,");
                    sb.Append("UserField1, UserField2, UserField3, UserField4, UserField5, UserField6, UserField7, UserField8,");
                    sb.Append("UserField9, UserField10, UserField11, UserField12, UserField13, UserField14, UserField15, UserField16 ");
                    sb.Append("from carddetail left outer join department d on dept=d.Id ");
                    sb.Append("left outer join titles t on title=t.Id ");
                    sb.AppendFormat("where cardnumber='{0}'", CardEncoded.ToString(CardId));
                    SqlDataReader reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, sb.ToString());
                    if (reader.Read())
                    {
                        cname.PersonalDetails = new PersonalDetail();
                        cname.PersonalDetails.LastName = reader.GetValue(0).ToString();
                        cname.PersonalDetails.FirstName = reader.GetValue(1).ToString();
                        cname.PersonalDetails.MiddleName = reader.GetValue(2).ToString();
                        // An empty or non-numeric date of birth falls back to 0 instead of
                        // stopping the read.
                        int dOB = 0;
                        try
                        {
                            dOB = int.Parse(reader.GetValue(3).ToString());
                        }
                        catch
                        {
                        }
                        cname.PersonalDetails.DOB = new GmsDateTime(dOB);
                        cname.PersonalDetails.PersonalID = reader.GetValue(4).ToString();
                        cname.PersonalDetails.Title = new NamedID(NamedIDType.CARD_USER_TITLES, int.Parse(reader.GetValue(5).ToString()), reader.GetValue(6).ToString());
                        cname.PersonalDetails.Department = new NamedID(NamedIDType.CARD_USER_DEPARTMENTS, int.Parse(reader.GetValue(7).ToString()), reader.GetValue(8).ToString());
                        cname.ContactInfo = new ContactInformation();
                        cname.ContactInfo.Street = reader.GetValue(9).ToString();
                        cname.ContactInfo.City = reader.GetValue(10).ToString();
                        cname.ContactInfo.State = reader.GetValue(11).ToString();
                        cname.ContactInfo.ZIP = reader.GetValue(12).ToString();
                        cname.ContactInfo.HomePhoneNo = reader.GetValue(13).ToString();
                        cname.ContactInfo.OfficePhoneNo = reader.GetValue(14).ToString();
                        cname.ContactInfo.OfficeExtension = reader.GetValue(15).ToString();
                        cname.LastModifiedBy = reader.GetValue(16).ToString();
                        cname.LastModifiedAt = new GmsDateTime(int.Parse(reader.GetValue(17).ToString()), int.Parse(reader.GetValue(18).ToString()));
                        // The loop bound comes from FieldCount, so the 16 user field columns fill
                        // Fields[0] to Fields[15]: column 19 maps to index 0 and column 34 to
                        // index 15.
                        for (int ii = 0; ii + 19 < reader.FieldCount; ii++)
                        {
                            cname.UserFields.Fields[ii] = reader.GetValue(ii + 19).ToString();
                        }
                    }
                    reader.Close();
                }
                catch
                {
                }
                finally
                {
                    conn.Close();
                }
            }
            return cname;
        }





        /// <summary>
        /// Collects the other cards in id's linked group, leaving id itself out. The group head is
        /// the card that lists id as a dependant, or id itself when no card does. The result is the
        /// head, when it is not id, followed by the head's other dependants. With head A linking B
        /// and C, asking for B gives A and C, and asking for A gives B and C. Returns null when the
        /// group has no other card.
        /// </summary>
        public static CardUniqueID[] GetIssuedCards(CardUniqueID id)
        {
            string cardnum = CardEncoded.ToString(id);
            CardUniqueID[] itemArray = null;
            System.Collections.ArrayList list = new System.Collections.ArrayList();
            StringBuilder sb = new StringBuilder();
            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    sb.AppendFormat("select cardnumber from linkedcards where dependant='{0}' and cardnumber <> '{1}'", cardnum, cardnum);
                    // ExecuteScalar takes only the first column of the first row, so when several
                    // cards list id as a dependant, only one of them becomes the head.
                    string first = (string)SqlDataAccess.ExecuteScalar(conn, CommandType.Text, sb.ToString());
                    sb.Length = 0;
                    if (first == null) first = cardnum;
                    else list.Add(first);
                    sb.Length = 0;
                    // first can come from the database, so its quotes are doubled before it goes
                    // back into SQL text.
                    sb.AppendFormat("select dependant from linkedcards where cardnumber='{0}' and dependant <> '{1}'", first.Replace("'", "''"), cardnum);
                    SqlDataReader reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, sb.ToString());
                    while (reader.Read())
                    {
                        list.Add(reader.GetString(0));
                    }
                    reader.Close();
                }
                catch
                {
                }
                finally
                {
                    conn.Close();
                }                
            }
            // Entries gathered before a failure are still converted, so an error part way through
            // can yield a partial list.
            if (list.Count > 0)
            {
                itemArray = new CardUniqueID[list.Count];
                for (int ii = 0; ii < list.Count; ii++)
                    itemArray[ii] = CardEncoded.ToCardID((string)list[ii]);
            }
            list = null;
            return itemArray;
        }

        /// <summary>
        /// True when some temporarycards row names id as its dependant, the same condition under
        /// which GetMasterCardID finds a master card; errors give false.
        /// </summary>
        public static bool IsKindOfTemporary(CardUniqueID id)
        {
            bool ret = false;
            StringBuilder sb = new StringBuilder();
            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    sb.AppendFormat("select cardnumber from temporarycards where dependant='{0}'", CardEncoded.ToString(id));
                    object countValue = SqlDataAccess.ExecuteScalar(conn, CommandType.Text, sb.ToString());
                    if (countValue != null)
                        ret = true;
                }
                catch
                {
                }
                finally
                {
                    conn.Close();
                }

            }
            return ret;
        }

        public static CardUniqueID GetMasterCardID(CardUniqueID tempId)
        {
            CardUniqueID ret = null;
            StringBuilder sb = new StringBuilder();
            try
            {
                sb.AppendFormat("select cardnumber from temporarycards where dependant='{0}'", CardEncoded.ToString(tempId));
                // This ExecuteScalar overload is called without a connection from this method. A
                // null or empty result leaves ret null, and so does any error.
                string s = (string)SqlDataAccess.ExecuteScalar(CommandType.Text, sb.ToString());
                if ((s != null) && (s != string.Empty))
                    ret = CardEncoded.ToCardID(s);
            }
            catch
            {
            }
            return ret;
        }

        public static CardUniqueID GetTemporaryCardID(CardUniqueID masterId)
        {
            CardUniqueID ret = null;
            StringBuilder sb = new StringBuilder();
            // Mirrors GetMasterCardID by reading the dependant column for a given master number.
            // No exception is caught here, so query and parse errors reach the caller.
            sb.AppendFormat("select dependant from temporarycards where cardnumber='{0}'", CardEncoded.ToString(masterId));
            string s = (string)SqlDataAccess.ExecuteScalar(CommandType.Text, sb.ToString());
            if ((s != null) && (s != string.Empty))
                ret = CardEncoded.ToCardID(s);
            return ret;
        }

        public static LastAccessInfo GetLastAccessInfo(CardUniqueID id)
        {
            // Stays null when the card has no CARDSTS row or when any step fails.
            LastAccessInfo access = null;

            StringBuilder sb = new StringBuilder();
            using (SqlConnection conn = Connection.GetConnection())
            {
                try
                {
                    sb.Append("select s.siteno, s.readerno, r.ReaderName, DayMonth, Year, hh, mm, ss ");
                    sb.Append("from CARDSTS s left outer join SITE_READER r on s.siteno=r.siteno and s.readerno=r.readerno ");
                    // This table is keyed by the three separate numeric fields, not by the encoded
                    // card string.
                    sb.AppendFormat("where cardcode={0} and IssueNo={1} and facility={2}", id.CardCode, id.IssueNo, id.Facility);
                    SqlDataReader reader = SqlDataAccess.ExecuteReader(conn, CommandType.Text, sb.ToString());
                    if (reader.Read())
                    {
                        CardReader c = new CardReader(int.Parse(reader.GetValue(0).ToString()),
                            int.Parse(reader.GetValue(1).ToString()), reader.GetValue(2).ToString());
                        // DayMonth packs two bytes: dividing by 256 gives the high byte and the
                        // remainder gives the low byte, so 3077 (0x0C05) gives day 12 and month 5.
                        int dayMonth = int.Parse(reader.GetValue(3).ToString());
                        int day = dayMonth / 256;
                        int month = dayMonth % 256;
                        int year = int.Parse(reader.GetValue(4).ToString());
                        byte h = (byte)int.Parse(reader.GetValue(5).ToString());
                        byte m = (byte)int.Parse(reader.GetValue(6).ToString());
                        byte s = (byte)int.Parse(reader.GetValue(7).ToString());
                        DateTime dt = GmsDateTime.CalculateRtuDateTime(new DateTime(year, day, month), h, m, s, true);
                        GmsDateTime accessTime = new GmsDateTime(dt);
                        access = new LastAccessInfo(c, accessTime);
                    }
                    reader.Close();
                }
                catch
                {
                }
                finally
                {
                    conn.Close();
                }
            }
            return access;
        }
    }
}
