using System;
using System.Runtime.InteropServices;
using Solrovia.GMS_API.AccessControl.AccessCard;
using Solrovia.GMS_API.AccessControl.Cardholder;

namespace Solrovia.GMS_API.AccessControl
{
    /// <summary>
    /// Nine fixed-width user fields of 41 chars each, 9 x 41 = 369, packed into a 328-char
    /// marshalled buffer.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 1, CharSet = CharSet.Unicode)]
    public class UDFArray
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = (int)ArraySizeConst.TOTAL_UDFARRAY_SIZE)]
        char[] privdata = null;

        public string this[int index]
        {
            get
            {
                string temp = null;
                // Indexes 0 to 8 pass this check; a read that runs past the buffer end makes
                // Array.Copy throw ArgumentException, which yields null.
                if ((0 > index) || (index > 8))
                    return null;

                try
                {
                    char[] arr = new char[(int)ArraySizeConst.UDFENTRY_SIZE];
                    Array.Copy(privdata, index * (int)ArraySizeConst.UDFENTRY_SIZE, arr, 0, (int)ArraySizeConst.UDFENTRY_SIZE);
                    temp = new string(arr);
                    // Fields are null-terminated; text after the first '\0' is dropped.
                    temp = temp.Split('\0')[0];
                }
                catch (ArgumentException)
                {
                    temp = null;
                }
                return temp;
            }
        }
    }


    /// <summary>
    /// Nine fixed-width fields of 21 chars each, 9 x 21 = 189, packed into a 168-char marshalled
    /// buffer.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 1, CharSet = CharSet.Unicode)]
    public class UDF8Array
    {
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = (int)ArraySizeConst.TOTAL_UDF8ARRAY_SIZE)]
        char[] privdata = null;

        public string this[int index]
        {
            get
            {
                string temp = null;
                // Same bounds rule as UDFArray: out-of-range indexes and reads past the buffer end
                // return null.
                if ((0 > index) || (index > 8))
                    return null;

                try
                {
                    char[] arr = new char[(int)ArraySizeConst.UDFENTRY2_SIZE];
                    Array.Copy(privdata, index * (int)ArraySizeConst.UDFENTRY2_SIZE, arr, 0, (int)ArraySizeConst.UDFENTRY2_SIZE);
                    temp = new string(arr);
                    temp = temp.Split('\0')[0];
                }
                catch (ArgumentException)
                {
                    temp = null;
                }
                return temp;
            }
        }

    }

    /// <summary>
    /// Sequential layout with fixed-size strings so the template matches a native structure; field
    /// order and sizes must not change.
    /// </summary>
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 8, CharSet = CharSet.Unicode)]
    public class CardTemplate
    {
        public CardTemplate()
        {
        }

        public short Index = 0;
        /// <summary>
        /// Low four bits pick the expiry kind, bit 0x10 the last-day-of-previous-month rule, and
        /// bits 16 to 25 the user flags.
        /// </summary>
        public int Mask = 0;
         [MarshalAs(UnmanagedType.ByValTStr, SizeConst=64)]
        public String accessLevelTemplateName;
        public int ExpireDate = 0;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 33)]
        public String CDF;
        public short UserType = 0;
        public short IssueNo = 0;
        public UInt16 FacilityCode = 0;
        public short Dept = 0;
        public short Title = 0;
        public UDFArray UDF = null;
        public UDF8Array UDF8 = null;
        public short CardStatus = 0;

    }

    /// <summary>
    /// A template that fills in a new card's ID parts, status, user flags, expiry date, access and
    /// cardholder fields.
    /// </summary>
    public class ExpandedCardTemplate : CardTemplate
    {
        private enum _CardTemplateFlags
          {
            Years                   = 0x00000001,   // Expire Periodic mask
            Months                  = 0x00000002,   // Expire Periodic mask
            Days                    = 0x00000004,   // Expire Periodic mask
            ddmmyyyy                = 0x00000008,   // Expire Periodic mask

            ExpiryDateMask          = 0x0000000F,   // Mask for Expire Periodic

            LastDayOfPrevMonth      = 0x00000010,   // Expire Periodic Flag
            // Card UserType - card type for searching
            DualUserControl         = 0x00010000,   // User flag to set user for dual user control                                                    UserType flag
            ExtShuntStrikeTime      = 0x00020000,   // User flag for extended shuttling time, used for e.g. disable users                             UserType flag
            LastCodeByte2PIN        = 0x00040000,   // User flag to add the 4th byte of a Wiegand Card to the PIN                                    UserType flag
            UsePIN2Access           = 0x00080000,   // User flag to set User as User PIN only, removing the need for card presentation at readers    UserType flag
            SupOperation            = 0x00100000,   // Operators can setup users with this flag set to Supervisor users                              UserType flag
            ExeOperation            = 0x00200000,   // Operators can setup users with this flag set to Executive users                               UserType flag
            EscortCapable           = 0x00400000,   // Allow the user to act as an escort                                                            UserType flag
            EscortRequired          = 0x00800000,   // Require a user with escort flag to accompany the user                                         UserType flag

            PermanentUser           = 0x01000000,   // Permanent user (can't be deleted)                                                             UserType flag
            StoreCodeLocally        = 0x02000000,   // Enable the storing of codes locally for degraded mode                                         UserType flag

            UserFlagMask            = 0x03FF0000    // Mask for all User flags
          };
  

        public ReadersAndFloorsAccess cardAccess = null;

        /// <summary>
        /// Copies field by field; UDF and UDF8 are shared references, not copies.
        /// </summary>
        public ExpandedCardTemplate(CardTemplate ct)
        {
          Index = ct.Index;
          Mask = ct.Mask;
          accessLevelTemplateName = ct.accessLevelTemplateName;
          ExpireDate = ct.ExpireDate;
          CDF = ct.CDF;
          UserType = ct.UserType;
          IssueNo = ct.IssueNo;
          FacilityCode = ct.FacilityCode;
          Dept = ct.Dept;
          Title = ct.Title;
          UDF = ct.UDF;
          UDF8 = ct.UDF8;
          CardStatus = ct.CardStatus;
        }

        /// <summary>
        /// Sentinel values (MAX_ISSUE_NO, MAX_FACILITY_NO, -1) mean keep the card's existing value.
        /// </summary>
        public void CopyToCardInfo(ref CardInfo ci)
        {
          // The cast keeps only the low byte of IssueNo.
          if (IssueNo != CardUniqueID.MAX_ISSUE_NO)
            ci.CardID.IssueNo = (byte) IssueNo;

          if (FacilityCode != CardUniqueID.MAX_FACILITY_NO)
            ci.CardID.Facility = FacilityCode;

          if (CardStatus != -1)
            ci.CardStatus.ID = CardStatus;

          if (UserType != -1)
            ci.UserType.ID = UserType;
            
          // User flags are always overwritten from Mask; there is no sentinel that keeps the
          // card's own flags.
          ConvertUserFlags(ref ci);

          // -1 means no expiry rule and leaves ValidTill unchanged; 0 is passed through as a date
          // value of 0.
          long expDate = ConvertDateFormat();
          if (expDate != -1)
            ci.ValidTill = new GmsDateTime(expDate);

          if (cardAccess != null)
          {
            // Copy contents of cardAccess to the ci's card access and replace existing values.
            ci.Access = cardAccess;
          }
        }

        public void CopyToCardholderInfo(ref CardholderInfo chi)
        {
            if (Dept != -1)
              chi.PersonalDetails.Department.ID = Dept;

            if (Title != -1)
              chi.PersonalDetails.Title.ID = Title;

            // Field1 is not set; UDF[0] and UDF[8] and UDF8[8] go unused. UDF and UDF8 must be
            // non-null here.
            chi.UserFields.CdfFilename = CDF;
            chi.UserFields.Field2 = UDF[1];
            chi.UserFields.Field3 = UDF[2];
            chi.UserFields.Field4 = UDF[3];
            chi.UserFields.Field5 = UDF[4];
            chi.UserFields.Field6 = UDF[5];
            chi.UserFields.Field7 = UDF[6];
            chi.UserFields.Field8 = UDF[7];
            chi.UserFields.Field9 = UDF8[0];
            chi.UserFields.Field10 = UDF8[1];
            chi.UserFields.Field11 = UDF8[2];
            chi.UserFields.Field12 = UDF8[3];
            chi.UserFields.Field13 = UDF8[4];
            chi.UserFields.Field14 = UDF8[5];
            chi.UserFields.Field15 = UDF8[6];
            chi.UserFields.Field16 = UDF8[7];
        }

        void ConvertUserFlags(ref CardInfo ci)
        {
          ci.UserFlags.DualUserControl = (Mask & (int)_CardTemplateFlags.DualUserControl) > 0;                        // User flag to set user for dual user control                                                    UserType flag
          ci.UserFlags.ExtendedTime = (Mask & (int)_CardTemplateFlags.ExtShuntStrikeTime) > 0;                       // User flag for extended shuttling time, used for e.g. disable users                             UserType flag
          ci.UserFlags.UserPinToAccess = (Mask & (int)_CardTemplateFlags.UsePIN2Access) > 0;                         // User flag to set User as User PIN only, removing the need for card presentation at readers    UserType flag
          ci.UserFlags.AddLastCodeByteToPin = (Mask & (int)_CardTemplateFlags.LastCodeByte2PIN) > 0;                 // User flag to add the 4th byte of a Wiegand Card to the PIN                                    UserType flag
          ci.UserFlags.PermanentUser = (Mask & (int)_CardTemplateFlags.PermanentUser) > 0;                           // Permanent user (can't be deleted)                                                             UserType flag
          ci.UserFlags.SupervisorOperation = (Mask & (int)_CardTemplateFlags.SupOperation) > 0;                      // Operators can setup users with this flag set to Supervisor users                              UserType flag
          ci.UserFlags.EscortRequired = (Mask & (int)_CardTemplateFlags.EscortRequired) > 0;                         // Require a user with escort flag to accompany the user                                         UserType flag
          ci.UserFlags.EscortCapable = (Mask & (int)_CardTemplateFlags.EscortCapable) > 0;                           // Allow the user to act as an escort                                                            UserType flag
          ci.UserFlags.StoreCodeForDegradedMode = (Mask & (int)_CardTemplateFlags.StoreCodeLocally) > 0;             // Enable the storing of codes locally for degraded mode                                         UserType flag
          ci.UserFlags.ExecutiveOperation = (Mask & (int)_CardTemplateFlags.ExeOperation) > 0;                        // Operators can setup users with this flag set to Executive users                               UserType flag
        }

        /// <summary>
        /// Returns the expiry as year &lt;&lt; 16 | month &lt;&lt; 8 | day, e.g. 15 March 2025
        /// gives 2025 &lt;&lt; 16 | 3 &lt;&lt; 8 | 15.
        /// </summary>
        long ConvertDateFormat()
        {
          // February always counts 28 days; leap years are not considered.
          int[] daysInMonth = { 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31 };     
          DateTime now = DateTime.Now;
          long ret = -1;
          int days = 0;

          // no expiry date
          if ((Mask & (int)_CardTemplateFlags.ExpiryDateMask) == 0)
            return -1;

          if (0 == ExpireDate)
            return 0;

          bool lastDayOfPrevMonth = false;
         
          // Only a single kind bit matches a case; a combination such as Years|Months falls to
          // default and returns -1.
          switch (Mask & (int)_CardTemplateFlags.ExpiryDateMask)
          {
            case (int)_CardTemplateFlags.ddmmyyyy:
              // A ddmmyyyy template stores the expiry value directly, returned without conversion.
              ret = ExpireDate;
              return ret;
                         
            case (int)_CardTemplateFlags.Days:
              days = ExpireDate;
              break;

            case (int)_CardTemplateFlags.Months:    
              {
                // get the start month from current date
                int iMonth = now.Month - 1;
                
                // get the number of months
                int nMonths = ExpireDate;

                // check if the last day of prev month is set
                lastDayOfPrevMonth = (Mask & (int)_CardTemplateFlags.LastDayOfPrevMonth) > 0;

                // add the actual days of each month
                for (int i = 0; i < nMonths; ++i)
                  days += daysInMonth[(i+iMonth)%12];
              }
              break;

            case (int)_CardTemplateFlags.Years:
              {
                 // A year counts as 365 days, so each leap day crossed moves the end one calendar
                 // day earlier.
                 days = ExpireDate * 365;
                 lastDayOfPrevMonth = (Mask & (int)_CardTemplateFlags.LastDayOfPrevMonth) > 0;
              }
              break;
            default:
              return ret;            
          }

          {
            // date time calculations
            TimeSpan dt = new TimeSpan(days, 0, 0, 0);
            // The period is counted from the current time; the result keeps only day, month and
            // year.
            now = now.Add(dt);
                       
            // calculate the month and day
            if (lastDayOfPrevMonth)
            {
              // Subtracting the day-of-month lands on the last day of the previous month, e.g. 10
              // May becomes 30 April.
              TimeSpan t = new TimeSpan(now.Day, 0, 0, 0);
              now = now.Subtract(t);
            }
            else
            {
              // Without the flag the card ends the day before the period is complete, e.g. 1 March
              // plus 30 days is 31 March, then 30 March.
              TimeSpan t = new TimeSpan(1, 0, 0, 0);
              now = now.Subtract(t);
            }
          }

          ret = MAKELONG(MAKEWORD(now.Day, now.Month), now.Year);

          return ret;
        }

        static long MAKELONG(int loWord, int hiWord)
        {
          return (hiWord << 16) | (loWord & 0xFFFF);
        }

        static int MAKEWORD(int loByte, int hiByte)
        {
          return (hiByte << 8) | (loByte & 0xFF);
        }

    }
}
