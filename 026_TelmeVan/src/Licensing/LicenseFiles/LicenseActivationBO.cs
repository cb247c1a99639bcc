/*
 * Applies license trigger codes to a TelmeVanLicense object and keeps the system database's screen
 * designs and group rules in step with the result. ActivateLicense stores the license in a field
 * and hands the trigger code to ManageLicenseFile. Its first switch edits feature-set names,
 * counts and expiry values held in numbered user strings. Its second switch may then run a
 * screen-design upgrade script when an earlier layout lookup returned 0. Static helpers rebuild
 * the comma-separated count strings, count doors through a stored procedure, and extend dashboard
 * and maintenance subscriptions, with message boxes reporting refusals and errors.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using TelmeVan.Premisys;
using TelmeVanLicensingEnum;

namespace TelmeVan.Licensing.LicenseFiles
{
    /// <summary>
    /// Holds the license being changed in _LicenseFile between ActivateLicense or ActivateFeature
    /// and the private helpers that edit it. The static members work only on a license passed in or
    /// on the database reached through AppContext.One, so they need no instance.
    /// </summary>
    internal class LicenseActivationBO
    {
        /// <summary>
        /// Returned by the dashboard, YOUGetItFirst and REST API activation methods.
        /// TrialAlreadyUsed comes only from a dashboard trial request when the stored access kind
        /// is already Full or Trial.
        /// </summary>
        internal enum SubscriptionLicenseActivationResult
        {
            Success,
            Failure,
            TrialAlreadyUsed
        }

        /// <summary>
        /// Set at the start of ActivateLicense and ActivateFeature. ManageLicenseFile and
        /// RemovePrinting read and write this field, so it must be assigned before either runs.
        /// </summary>
        private TelmeVanLicense _LicenseFile;

        /// <summary>
        /// Trigger codes 8, 9, 10, 14, 15, 24, 25, 27, 30, 31, 32, 33 and 35 read
        /// numberOfClientsOrDemoDays as a count or a number of days; the other codes ignore it.
        /// isLicenseActivate separates activation, which sets ExpireMode to "N" for the feature-set
        /// codes and allows the screen-design upgrade, from the removal path.
        /// </summary>
        public void ActivateLicense(bool isLicenseActivate, TelmeVanLicense licenseFile, int fileResult,
            int numberOfClientsOrDemoDays)
        {
            _LicenseFile = licenseFile;
            ManageLicenseFile(isLicenseActivate, fileResult, numberOfClientsOrDemoDays);
        }

        /// <summary>
        /// Returns true, after showing a failure message, when the door count is over the cap for
        /// the license type. Types 1066 and 3 allow 8 doors, and types 1067, 1068, 4 and 5 allow
        /// 40. For example, type 3 with 9 doors gives true and with 8 doors gives false. Any other
        /// type returns false without querying the database.
        /// </summary>
        public static bool DoorLimitExceedLicense(int licenseType)
        {
            var returnResult = false;
            if (licenseType == 1066 || licenseType == 3)
            {
                // GetTotalAcrCount returns 0 on any database error, so a failed count lets this
                // check pass.
                if (GetTotalAcrCount() > 8)
                {
                    MessageBox.Show(
                        $@"{TelmeVanResources.License_cannot_be_activated_}{TelmeVanResources.Doors_in_system_exceed_license_maximum_of_8}{TelmeVanResources.Delete_doors_until_maximum_is_reached_and_retry_activation_}",
                        TelmeVanResources.Activation_Failure);
                    returnResult = true;
                }
            }
            else if (licenseType == 1067 || licenseType == 1068 || licenseType == 4 || licenseType == 5)
            {
                if (GetTotalAcrCount() > 40)
                {
                    MessageBox.Show(
                        $@"{TelmeVanResources.License_cannot_be_activated_}{TelmeVanResources.Doors_in_system_exceed_license_maximum_of_40}{TelmeVanResources.Delete_doors_until_maximum_is_reached_and_retry_activation_}",
                        TelmeVanResources.Activation_Failure);
                    returnResult = true;
                }
            }
            return returnResult;
        }

        /// <summary>
        /// Turns the feature's user option on and keeps the license in _LicenseFile. Only the
        /// listed API, SNMP, muster-reporting and legacy OEM features get a message asking for an
        /// application close and service restart. That message uses the legacy OEM caption for
        /// LegacyOEMSupport and the API caption for the rest.
        /// </summary>
        public void ActivateFeature(TelmeVanLicense licenseFile, LicensedFeature feature)
        {
            _LicenseFile = licenseFile;
            // The enum value is used directly as the user option index.
            _LicenseFile.SetUserOption((int) feature, true);
            if (feature == LicensedFeature.AlarmAcknowledgementAPI ||
                feature == LicensedFeature.CardholderAPI ||
                feature == LicensedFeature.QueryAPI ||
                feature == LicensedFeature.StatusAPI ||
                feature == LicensedFeature.TransactionAPI ||
                feature == LicensedFeature.ActionAPI ||
                feature == LicensedFeature.SNMP ||
                feature == LicensedFeature.MusterReporting ||
                feature == LicensedFeature.LegacyOEMSupport)
                MessageBox.Show(
                    $@"{feature + TelmeVanResources._activated}{TelmeVanResources.Please_close_PremiSys_application_and_}{TelmeVanResources.restart_TelmeVan_Windows_service_for_license_to_take_effect}",
                    feature == LicensedFeature.LegacyOEMSupport ?
                        TelmeVanResources.LegacyOEMSupportLicenseActivation : TelmeVanResources.API_License_Activation);
        }


        /// <summary>
        /// Works in two passes: the first switch edits the license for the trigger code, and the
        /// second decides whether to run a screen-design upgrade. User string 2 receives the
        /// feature-set name. Code 8 reads slot 3 as the client count, code 9 reads slot 4 as
        /// enterprise stations, codes 11 and 12 read slot 5 as maintenance years, the reader codes
        /// keep letter counts in slot 6, and code 30 keeps mobile feature counts in slot 9.
        /// </summary>
        private void ManageLicenseFile(bool licenseActivate, int fileResult, int numberOfClientsOrDemoDays)
        {
            var query = string.Empty;
            // Set by the layout lookups of codes 5 and 6. It stays 0 for codes 4 and 7 and
            // whenever no lookup ran. The second switch treats 0 as "no matching layout", so when
            // activating, those codes run the upgrade script.
            var resultValueForUpgrade = 0;
            switch (fileResult) //Read Client file
            {
                // Codes 1 and 2 only write the feature-set name, plus the expiry mode on
                // activation. Their layout check happens in the second switch.
                case 1: //BadgePro
                    if (licenseActivate)
                        _LicenseFile.ExpireMode = "N";
                    _LicenseFile.SetUserString(2,
                        LicenseFeatureSetType.BadgePro.ToString());
                    break;
                case 2: //Badge Express
                    if (licenseActivate)
                        _LicenseFile.ExpireMode = "N";
                    _LicenseFile.SetUserString(2,
                        LicenseFeatureSetType.BadgeExpress.ToString());
                    break;
                case 3: //AccessEntree
                    // In demo mode the license is left unchanged and only a failure message is
                    // shown.
                    if (!AppContext.One.IsRackArmorDemo)
                    {
                        if (licenseActivate)
                            _LicenseFile.ExpireMode = "N";

                        _LicenseFile.SetUserString(2,
                            LicenseFeatureSetType.AccessEntree.ToString());
                        // Slot 3 is replaced with 1 here, not added to, so any existing client
                        // count is overwritten.
                        _LicenseFile.SetUserString(3, "1");

                        // RemovePrinting also zeroes slot 4 and deletes rows from the database, so
                        // this code changes persisted data beyond the license object.
                        RemovePrinting();
                    }
                    else
                    {
                        MessageBox.Show(
                            $@"{TelmeVanResources.License_cannot_be_activated_}{TelmeVanResources.Can_not_upgrade_license_to_PremiSys_LT}{TelmeVanResources.Please_Contact_representative_for_correct_license}",
                            TelmeVanResources.Activation_Failure);
                    }
                    break;
                case 4: //AccessNoPrint
                    if (!AppContext.One.IsRackArmorDemo)
                    {
                        if (licenseActivate)
                            _LicenseFile.ExpireMode = "N";

                        _LicenseFile.SetUserString(2,
                            LicenseFeatureSetType.AccessNoPrint.ToString());
                        _LicenseFile.SetUserString(3, "2");
                    }
                    else
                    {
                        MessageBox.Show(
                            $@"{TelmeVanResources.License_cannot_be_activated_}{TelmeVanResources.Can_not_upgrade_license_to_PremiSys}{TelmeVanResources.Please_Contact_representative_for_correct_license}",
                            TelmeVanResources.Activation_Failure);
                    }
                    break;
                case 5: //Access                      
                    if (licenseActivate) //on activation
                    {
                        //update screen Design
                        query = "select * from layouts where Name='ExpressionsID - HealthCare' OR Name='PremiSys'";
                        // With chkrow true, ScreenDesignManager returns the first column of the
                        // first matching layouts row cast to int. It returns 0 when no row matches
                        // or the query fails.
                        resultValueForUpgrade = ScreenDesignManager(query, true);
                        //end
                        _LicenseFile.ExpireMode = "N";
                        _LicenseFile.SetUserString(3, "2");
                        _LicenseFile.SetUserString(2, LicenseFeatureSetType.Access.ToString());
                    }
                    else if (!AppContext.One.IsRackArmorDemo)  //on removal
                    {
                        //update screen Design
                        if (AppContext.One.IsPremiSysIDBadgePro || AppContext.One.IsPremiSysIDBadgeExpress)
                        {
                            // Removal path outside demo mode. Whichever of these lookups runs last
                            // sets resultValueForUpgrade, but the second switch ignores that value
                            // when not activating.
                            query = "select * from layouts where Name='ExpressionsID - HealthCare'";
                            resultValueForUpgrade = ScreenDesignManager(query, true);
                        }
                        if (AppContext.One.IsPremiSysIDAccessNoBadging)
                        {
                            query = "select * from layouts where Name='ExpressionsID - HealthCare' OR Name='PremiSys'";
                            resultValueForUpgrade = ScreenDesignManager(query, true);
                        }
                        if (AppContext.One.IsPremiSysIDAccessEntree)
                        {
                            // Slot 3 is set to 2 for an installation flagged as AccessEntree;
                            // other installations keep their value.
                            _LicenseFile.SetUserString(3, "2");
                        }
                        //end
                        _LicenseFile.SetUserString(2, LicenseFeatureSetType.Access.ToString());
                    }
                    else
                    {
                        MessageBox.Show(
                            $@"{TelmeVanResources.License_cannot_be_activated_}{TelmeVanResources.Can_not_upgrade_license_to_PremiSys}{TelmeVanResources.Please_Contact_representative_for_correct_license}",
                            TelmeVanResources.Activation_Failure);
                    }
                    break;
                case 6: //AccessPro                    
                    if (licenseActivate) //on activation
                    {
                        //update screen Design
                        query = "select * from layouts where Name='ExpressionsID - HealthCare' OR Name='PremiSys'";
                        // On activation this lookup alone decides, in the second switch, whether
                        // the upgrade script runs.
                        resultValueForUpgrade = ScreenDesignManager(query, true);
                        //end
                        _LicenseFile.ExpireMode = "N";
                    }
                    else  //on removal
                    {
                        if (AppContext.One.IsRackArmorDemo)
                        {
                            // Passing 0 makes SetReaderLicenseCount reset the B entry to 0 rather
                            // than add to it, so removal in demo mode clears those readers and
                            // sets slot 3 to 3.
                            var tempBreakdownString = SetReaderLicenseCount(_LicenseFile.GetUserString(6),
                                "B", 0);
                            _LicenseFile.SetUserString(6, tempBreakdownString);
                            _LicenseFile.SetUserString(3, "3");
                        }
                        //update screen Design
                        if (AppContext.One.IsPremiSysIDBadgePro || AppContext.One.IsPremiSysIDBadgeExpress)
                        {
                            query = "select * from layouts where Name='ExpressionsID - HealthCare'";
                            resultValueForUpgrade = ScreenDesignManager(query, true);
                        }
                        if (AppContext.One.IsPremiSysIDAccessProNoBadging)
                        {
                            query = "select * from layouts where Name='PremiSys'";
                            resultValueForUpgrade = ScreenDesignManager(query, true);
                            // Slot 3 is only raised to 3, never lowered, so a value of 4 stays 4.
                            // A non-numeric slot makes Convert.ToInt32 throw, and this first
                            // switch has no try block around it.
                            if (Convert.ToInt32(_LicenseFile.GetUserString(3)) < 3)
                            {
                                _LicenseFile.SetUserString(3, "3");
                            }
                        }
                        if (AppContext.One.IsPremiSysIDAccess ||
                            AppContext.One.IsPremiSysIDAccessEntree ||
                            AppContext.One.IsPremiSysIDAccessNoBadging)
                        {
                            _LicenseFile.SetUserString(3, "3");
                        }
                        //end
                    }
                    // Runs for both activation and removal, after the branches above.
                    _LicenseFile.SetUserString(2, LicenseFeatureSetType.AccessPro.ToString());
                    break;
                case 7: //AccessProNoPrint                   
                    if (licenseActivate)
                        _LicenseFile.ExpireMode = "N";

                    // && binds tighter than ||, so this reads (not activating and AccessNoBadging)
                    // or AccessEntree. An AccessEntree installation therefore gets slot 3 set to 3
                    // on activation as well.
                    if (!licenseActivate && AppContext.One.IsPremiSysIDAccessNoBadging ||
                        AppContext.One.IsPremiSysIDAccessEntree)
                    {
                        _LicenseFile.SetUserString(3, "3");
                    }

                    // Unlike code 6, this demo reset runs on activation as well as on removal.
                    if (AppContext.One.IsRackArmorDemo)
                    {
                        var tempBreakdownString = SetReaderLicenseCount(_LicenseFile.GetUserString(6),
                            "B", 0);
                        _LicenseFile.SetUserString(6, tempBreakdownString);
                        _LicenseFile.SetUserString(3, "3");
                    }
                    _LicenseFile.SetUserString(2,
                        LicenseFeatureSetType.AccessProNoPrint.ToString());
                    break;
                case 8: //Client Station  
                    if (AppContext.One.IsPremiSysIDAccess || AppContext.One.IsPremiSysIDAccessNoBadging)
                    {
                        // For these installations the passed count is overridden, so each code 8
                        // adds exactly one client. For example, slot 3 of "2" with a passed 3
                        // becomes "5", or "3" when either flag is set.
                        numberOfClientsOrDemoDays = 1;
                    }
                    // Convert.ToInt32 reads a null slot as 0 but throws FormatException on an
                    // empty or non-numeric one; the same holds for slots 4 and 5 below.
                    var numberOfClients = Convert.ToInt32(_LicenseFile.GetUserString(3));
                    numberOfClients += numberOfClientsOrDemoDays;
                    _LicenseFile.SetUserString(3, Convert.ToString(numberOfClients));
                    break;
                case 9: //Enterprise Station
                    var numberOfEnterpriseStations = Convert.ToInt32(_LicenseFile.GetUserString(4));
                    numberOfEnterpriseStations += numberOfClientsOrDemoDays;
                    _LicenseFile.SetUserString(4, Convert.ToString(numberOfEnterpriseStations));
                    break;
                case 10: //Demo Days
                    DateTime expiryDate;
                    // The soft expiry is parsed and rewritten in the current culture's short date
                    // format. If it does not parse, nothing changes. With a passed 30, the soft
                    // expiry moves 30 days later.
                    if (DateTime.TryParse(_LicenseFile.ExpireDateSoft, out expiryDate))
                    {
                        _LicenseFile.ExpireDateSoft = expiryDate.AddDays(numberOfClientsOrDemoDays).ToShortDateString();
                    }
                    break;
                case 11: //Maintanance Years
                    var maintananceYears = Convert.ToInt32(_LicenseFile.GetUserString(5));
                    // Adds exactly one year, whatever count was passed.
                    maintananceYears++;
                    _LicenseFile.SetUserString(5, Convert.ToString(maintananceYears));
                    break;
                case 12: //OEM
                    // Each OEM code adds 10 to slot 5, so two OEM activations add 20.
                    var result = Convert.ToInt32(_LicenseFile.GetUserString(5));
                    result += 10; //OEM maintanance years is always 10
                    _LicenseFile.SetUserString(5, Convert.ToString(result));
                    break;
                // Codes 14, 15, 24, 25, 27 and 31 each add the passed count to one letter in slot
                // 6: A, B, C, D, E and G in that order. A passed 0 resets that letter to 0 instead
                // of leaving it unchanged.
                case 14:
                    //Mobile Readers
                    var mobileReaderLicenseString = SetReaderLicenseCount(_LicenseFile.GetUserString(6),
                        "A",
                        numberOfClientsOrDemoDays);
                    _LicenseFile.SetUserString(6, mobileReaderLicenseString);
                    break;
                case 15:
                    //RackArmor Readers
                    var rackArmorReaderLicenseString = SetReaderLicenseCount(_LicenseFile.GetUserString(6),
                        "B",
                        numberOfClientsOrDemoDays);
                    _LicenseFile.SetUserString(6, rackArmorReaderLicenseString);
                    break;
                case 16: //Rack Armor Demo 
                    if (licenseActivate)
                    {
                        _LicenseFile.ExpireMode = "N";
                    }
                    _LicenseFile.SetUserString(2,
                        LicenseFeatureSetType.RackArmorDemo.ToString());
                    // Passing 1 adds one B reader rather than setting the count to 1, so B:2
                    // becomes B:3.
                    var tempLicenseRackArmorValue = SetReaderLicenseCount(_LicenseFile.GetUserString(6),
                        "B",
                        1);
                    _LicenseFile.SetUserString(6, tempLicenseRackArmorValue);
                    break;
                case 24:
                    //Number of Single Handset Connections
                    var portableLocatorLicenseString = SetReaderLicenseCount(_LicenseFile.GetUserString(6),
                        "C",
                        numberOfClientsOrDemoDays);
                    _LicenseFile.SetUserString(6, portableLocatorLicenseString);
                    break;
                case 25:
                    //Number of Locator
                    var customerLicenseString = SetReaderLicenseCount(_LicenseFile.GetUserString(6),
                        "D",
                        numberOfClientsOrDemoDays);
                    _LicenseFile.SetUserString(6, customerLicenseString);
                    break;
                case 27:
                    //Wireless Lock Reader
                    var wirelessLockLicenseString = SetReaderLicenseCount(_LicenseFile.GetUserString(6),
                        "E",
                        numberOfClientsOrDemoDays);
                    _LicenseFile.SetUserString(6, wirelessLockLicenseString);
                    break;
                case 30:
                    //Mobile Feature Mobile Reader
                    var mobileTrackingLicenseString = SetMobileFeatureCount(_LicenseFile.GetUserString(9),
                        LicenseMobileFeatureType.MobileReader, numberOfClientsOrDemoDays);
                    _LicenseFile.SetUserString(9, mobileTrackingLicenseString);
                    break;
                case 31:
                    //Resident Manager Readers
                    var residentManagerReadersLicenseString = SetReaderLicenseCount(_LicenseFile.GetUserString(6),
                        "G",
                        numberOfClientsOrDemoDays);
                    _LicenseFile.SetUserString(6, residentManagerReadersLicenseString);
                    var mobileLicenses = _LicenseFile.ResidentManagerMobileTotalLicenses;
                    // After the G readers are added, one mobile license is granted through
                    // IncrementLicenseCount only when ResidentManagerMobileTotalLicenses reads 0.
                    if (mobileLicenses == 0)
                    {
                        _LicenseFile.IncrementLicenseCount((int)ELicensingField.ELicensingField_ResidentManagerMobileLicenses, 0, 1);
                    }
                    break;
                case 32:
                    //Resident Manager Mobile license
                    _LicenseFile.IncrementLicenseCount((int)ELicensingField.ELicensingField_ResidentManagerMobileLicenses, 0, numberOfClientsOrDemoDays);
                    break;
                case 33:
                    _LicenseFile.IncrementLicenseCount((int)ELicensingField.ELicensingField_ResidentManagerMobileLicenses, 1, numberOfClientsOrDemoDays);
                    break;
                case 35:
                    _LicenseFile.IncrementLicenseCount((int)ELicensingField.ELicensingField_ResidentManagerMobileLicenses, 2, numberOfClientsOrDemoDays);
                    break;
                default:
                    // Codes with no case here, such as 13, leave the license untouched, and the
                    // second switch does nothing for them either.
                    MessageBox.Show(TelmeVanResources.Read_License_File___trigger_code_Unknown);
                    break;
            }
            //Upgrade screen Designs  
            try
            {
                // Second pass, run for every code after the license edits above. Failures inside
                // it are reported in a message box instead of propagating.
                switch (fileResult) //Update screen Designs after file upgradation
                {
                    case 1:
                    case 2:
                        query = "select * from layouts where Name='ExpressionsID - HealthCare'";
                        // Codes 1 and 2 do their own lookup. They run the badging upgrade only
                        // when activating and the lookup returns 0.
                        if (ScreenDesignManager(query, true) == 0)
                        {
                            if (licenseActivate)
                            {
                                query = Resource.ScreenDesigns_UpgradeToBadging;
                                ScreenDesignManager(query, false);
                            }
                        }
                        break;
                    case 4:
                    case 5:
                    case 6:
                    case 7:
                        // For codes 4 to 7 the decision rests on resultValueForUpgrade from the
                        // first pass. On removal nothing runs here.
                        if (resultValueForUpgrade == 0 && licenseActivate)
                        {
                            query = Resource.ScreenDesigns_UpgradeToPremiSys;
                            ScreenDesignManager(query, false);
                        }
                        break;
                    default:
                        break;
                }
            }
            catch (Exception)
            {
                MessageBox.Show(TelmeVanResources.Screen_Designs_have_not_been_updated, TelmeVanResources.Error,
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Runs whatever text query holds at this point once more as a non-query.
                // ScreenDesignManager catches its own errors, so this call does not throw again.
                ScreenDesignManager(query, false);
            }
        }

        /// <summary>
        /// Runs one SQL text against the system database on a new connection. With chkrow true it
        /// returns ExecuteScalar's first column of the first row cast to int; with chkrow false it
        /// executes the batch and returns 0. Any exception is swallowed and returns 0, including
        /// the cast failing on null when no row matches, so callers cannot tell "no row" from a
        /// failure.
        /// </summary>
        private static int ScreenDesignManager(string screeDesignQuery, bool chkrow)
        {
            var updatedrows = 0;
            var combinedQuery = string.Empty;

            combinedQuery += screeDesignQuery;

            try
            {
                using (var myConnection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    myConnection.Open();

                    using (var sqlCommand = new SqlCommand(combinedQuery, myConnection))
                    {
                        if (chkrow)
                        {
                            updatedrows = (int)sqlCommand.ExecuteScalar();
                        }
                        else
                        {
                            sqlCommand.ExecuteNonQuery();
                        }
                    }
                }
            }
            catch (Exception)
            {
                return 0;
            }
            return updatedrows;
        }

        private static int GetTotalAcrCount()
        {
            var returnResult = 0;
            try
            {
                using (var myConnection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    myConnection.Open();
                    using (var cmd = new SqlCommand("ID_ACRCount", myConnection))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        // The output parameter starts as DBNull. Its value is read only after
                        // ExecuteNonQuery returns.
                        var sqlParameter = new SqlParameter("@Count", SqlDbType.SmallInt)
                        {
                            IsNullable = true,
                            Direction = ParameterDirection.Output,
                            Value = DBNull.Value
                        };
                        cmd.Parameters.Add(sqlParameter);
                        cmd.ExecuteNonQuery();
                        returnResult = Convert.ToInt16(sqlParameter.Value);
                    }
                }
            }
            catch (Exception)
            {
            }

            return returnResult;
        } 

        /// <summary>
        /// Parses a string such as "A:2,B:1" into letter-to-count pairs and adds
        /// currentLicenseTotal to readerType's letter, or sets that letter to 0 when
        /// currentLicenseTotal is 0, then joins the pairs again. For example, ("A:2,B:1", "B", 3)
        /// gives "A:2,B:4", ("A:2,B:1", "B", 0) gives B:0, and ("A:2", "C", 5) yields entries A:2
        /// and C:5.
        /// </summary>
        [Localizable(false)]
        public static string SetReaderLicenseCount(string licenseString, [Localizable(false)] string readerType, int currentLicenseTotal)
        {
            var breakdown = new Dictionary<char, int>();
            foreach (var licenseToken in licenseString.Split(','))
            {
                var seperatorIndex = licenseToken.IndexOf(':');
                // Tokens without a colon, or starting with one, are dropped. An empty
                // licenseString therefore yields only the new entry.
                if (seperatorIndex > 0) // skip invalid attempts
                {
                    // Only the single character just before the colon is the key, so "AB:3" is
                    // stored under B.
                    var licenseType = licenseToken[seperatorIndex - 1];
                    var value = licenseToken.Substring(seperatorIndex + 1);
                    // An empty count reads as 0; a non-numeric one throws FormatException.
                    var numberOfLicenses = value.Length > 0 ? Convert.ToInt32(value) : 0;
                    // Add throws ArgumentException if the same letter appears twice in the input.
                    breakdown.Add(licenseType, numberOfLicenses);
                }
            }

            // Only the first character of readerType is used, and an empty readerType throws.
            var characterfromReaderType = readerType[0];

            //Add empty entry for licenseType not found in existing license string
            if (!breakdown.ContainsKey(characterfromReaderType))
                breakdown.Add(characterfromReaderType, 0);

            breakdown[characterfromReaderType] = currentLicenseTotal == 0
                ? 0
                : breakdown[characterfromReaderType] + currentLicenseTotal;

            var combinedLicenseString = string.Join(",",
                breakdown.Select(a => string.Format("{0}:{1}", a.Key, a.Value)));

            return combinedLicenseString;
        }

        /// <summary>
        /// Treats the string as comma-separated entries indexed by the enum value minus one. It
        /// replaces the part of that entry before its first colon with currentLicenseTotal. For
        /// example, "0:a,0:b" with a feature of enum value 2 and a total of 4 gives "0:a,4:b". An
        /// enum value larger than the entry count throws IndexOutOfRangeException.
        /// </summary>
        [Localizable(false)]
        private static string SetMobileFeatureCount(string licenseString, LicenseMobileFeatureType featureType, int currentLicenseTotal)
        {
            var breakdown = licenseString.Split(',');

            var tempString = breakdown[(int)featureType - 1];
            var splitString = tempString.Split(':');

            // The count is overwritten, not added to. An entry with no colon is replaced whole by
            // the count.
            splitString[0] = currentLicenseTotal.ToString();

            tempString = String.Join(":", splitString);
            breakdown[(int)featureType - 1] = tempString;

            var combineLicenseString = String.Join(",", breakdown);

            return combineLicenseString;
        }

        /// <summary>
        /// Zeroes slot 4 and deletes every group rule with rule_id 1 or 73 in one SubmitChanges,
        /// then writes config value NdeLT as true. The config write happens even when no rules
        /// matched.
        /// </summary>
        private void RemovePrinting()
        {
            _LicenseFile.SetUserString(4, 0.ToString());

            //turn off "printed" users
            using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var printedUsers = from s in dc.GroupRules
                                   where s.rule_id == 1 || s.rule_id == 73
                                   select s;

                if (printedUsers.Any())
                {
                    dc.GroupRules.DeleteAllOnSubmit(printedUsers);
                    dc.SubmitChanges();
                }
            }
            ConfigValue.WriteValue("NdeLT", true);
        }
        
        /// <summary>
        /// Code 23 starts a 180-day trial and code 24 adds a year of full access. Any other code
        /// returns Failure without touching the license. Both success paths store the access kind
        /// and an expiry string and turn on the Dashboard option.
        /// </summary>
        internal static SubscriptionLicenseActivationResult ActivateDashboardLicense(TelmeVanLicense telmevanLicense, int result)
        {
            if (result == 23)  // License Request for 180 days Trial
            {
                // A trial is granted only when the stored access kind is neither Full nor Trial.
                if (telmevanLicense.GetVarChar(SKGETVARCHAR.SKF_DashboardAccessKind) == SKSubscriptionAccessKind.Full.ToString() 
                    || telmevanLicense.GetVarChar(SKGETVARCHAR.SKF_DashboardAccessKind) == SKSubscriptionAccessKind.Trial.ToString())
                    return SubscriptionLicenseActivationResult.TrialAlreadyUsed;

                DateTime currentDateTime = DateTime.Now;
                DateTime expirationDateTime = currentDateTime.AddDays(180);

                telmevanLicense.SetVarChar(SKGETVARCHAR.SKF_DashboardAccessKind, SKSubscriptionAccessKind.Trial.ToString());
                // Written with InvariantCulture; code 24 reads this value back with
                // DateTime.TryParse.
                telmevanLicense.SetVarChar(SKGETVARCHAR.SKF_DashboardAccessExpDate, expirationDateTime.ToString(CultureInfo.InvariantCulture));
                telmevanLicense.SetUserOption((int)LicensedFeature.Dashboard, true);
                return SubscriptionLicenseActivationResult.Success;
            }

            if (result == 24)  // License Request for one year - i.e. Per Client Activation
            {
                DateTime currentDateTime = DateTime.Now;
                var expirationDateTime = currentDateTime.AddDays(365);
                string existingDashboardAccessExpDateString = telmevanLicense.GetVarChar(SKGETVARCHAR.SKF_DashboardAccessExpDate);
                DateTime existingDashboardAccessExpDate = DateTime.MinValue;
                bool isExistingDashboardAccessExpDateDefined = false;
                if (!string.IsNullOrEmpty(existingDashboardAccessExpDateString))
                {
                    isExistingDashboardAccessExpDateDefined = 
                        DateTime.TryParse(existingDashboardAccessExpDateString, out existingDashboardAccessExpDate);
                }
                // An expiry still in the future is extended from its own date, otherwise the year
                // counts from now. For example, an expiry 100 days ahead becomes 465 days from
                // now. An expired, empty or unparseable one becomes 365 days from now.
                if (isExistingDashboardAccessExpDateDefined 
                    && existingDashboardAccessExpDate != DateTime.MinValue
                    && existingDashboardAccessExpDate > currentDateTime)
                {
                    expirationDateTime = existingDashboardAccessExpDate.AddDays(365);
                }

                telmevanLicense.SetVarChar(SKGETVARCHAR.SKF_DashboardAccessKind, SKSubscriptionAccessKind.Full.ToString());
                telmevanLicense.SetVarChar(SKGETVARCHAR.SKF_DashboardAccessExpDate, expirationDateTime.ToString(CultureInfo.InvariantCulture));
                telmevanLicense.SetUserOption((int)LicensedFeature.Dashboard, true);
                return SubscriptionLicenseActivationResult.Success;
            }

            return SubscriptionLicenseActivationResult.Failure;
        }

        /// <summary>
        /// Only code 1 succeeds. It moves the maintenance date one year past the base from
        /// CalculateOldExpiration and enables the feature option; other codes change nothing.
        /// </summary>
        internal static SubscriptionLicenseActivationResult ActivateYOUGetItFirstLicense(TelmeVanLicense telmevanLicense, int result)
        {
            // Activate the YOUGetItFirst feature, and extend the maintenance date by a year.
            if (result == 1)
            {
                int month = 0, day = 0, year = 0;
                // GetVarDate fills month, day and year through ref and returns a status;
                // CalculateOldExpiration uses the parts only when that status is 1.
                int getResult = telmevanLicense.GetVarDate(SKGETVARDATE.SKF_MaintenanceDate, ref month, ref day, ref year);
                var expiryDate = CalculateOldExpiration(getResult, year, month, day);
                DateTime newExpirationDate = expiryDate.AddYears(1);  // maintenance license expiry should be for a year.
                telmevanLicense.SetVarDate(SKGETVARDATE.SKF_MaintenanceDate, newExpirationDate.Month, newExpirationDate.Day, newExpirationDate.Year);
                telmevanLicense.SetUserOption((int)LicensedFeature.YOUGetItFirst, true);
                return SubscriptionLicenseActivationResult.Success;
            }
            return SubscriptionLicenseActivationResult.Failure;
        }

        /// <summary>
        /// Follows the same steps as ActivateYOUGetItFirstLicense, but on the mobile-access
        /// maintenance date and the REST API option.
        /// </summary>
        internal static SubscriptionLicenseActivationResult ActivatePremiSysRestApiLicense(TelmeVanLicense telmevanLicense, int result)
        {
            if (result == 1)
            {
                int month = 0; int day = 0; int year = 0;
                int getResult = telmevanLicense.GetVarDate(SKGETVARDATE.SKF_MobileAccessMaintenanceDate, ref month, ref day, ref year);
                var expiryDate = CalculateOldExpiration(getResult, year, month, day);
                DateTime newExpirationDate = expiryDate.AddYears(1);
                telmevanLicense.SetVarDate(SKGETVARDATE.SKF_MobileAccessMaintenanceDate, newExpirationDate.Month, newExpirationDate.Day, newExpirationDate.Year);
                telmevanLicense.SetUserOption((int)LicensedFeature.PremiSysRestApi, true);
                return SubscriptionLicenseActivationResult.Success;
            }

            return SubscriptionLicenseActivationResult.Failure;
        }

        /// <summary>
        /// Builds the base date for a one-year extension. The stored date is used only when
        /// getResult is 1, year is after 2000 and the parts form a valid date; otherwise the base
        /// is DateTime.MinValue. A base more than a day in the past is replaced by yesterday's
        /// date, so an expired or unset date extends from yesterday while a current or future one
        /// extends from itself.
        /// </summary>
        private static DateTime CalculateOldExpiration(int getResult, int year, int month, int day)
        {
            DateTime expiryDate = DateTime.MinValue;
            if (getResult == 1)
            {
                if (year > 2000)  // 1899 is if the date is not set 
                {                    
                    try
                    {
                        // Invalid parts, such as month 13, throw ArgumentOutOfRangeException,
                        // which is caught and leaves MinValue.
                        expiryDate = new DateTime(year, month, day);
                    }
                    catch (ArgumentOutOfRangeException)
                    {
                        
                    }
                }
            }

            if (expiryDate.AddDays(1) < DateTime.Now)  // +1 is for logic of if expiry date is yesterday, we are still in today so we have another day get into the future
            {
                DateTime getDate = DateTime.Now;
                getDate = getDate.AddDays(-1);
                // .Date drops the time, so the base becomes yesterday at midnight.
                expiryDate = getDate.Date;
            }

            return expiryDate;
        }
    }
}
