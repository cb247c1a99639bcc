/*
 * Gates all diagnostic output behind one process-wide switch and sends it to a nested NLog wrapper
 * that configures a file target on first use. It also provides two standalone helpers: one escapes
 * quotes in text for SQL literals and one produces nine-digit random strings. SetLogging(true)
 * must be called before any wrapper writes; until then every Log call returns at once. All state
 * is static, so one switch and one NLog configuration serve the whole process.
 */
using System;
using NLog;

namespace VelocityDoorGroups
{
    internal class UtilityFunctions
    {
        #region Member Variables
        private static bool _Initialized = false;
        /// <summary>
        /// Every Log wrapper checks this before touching NLog. It is false by default, so nothing
        /// is written and NLog is never configured until SetLogging(true) runs.
        /// </summary>
        private static bool _EnableLogging = false;
        private static Random _RandomNum = new Random();
        #endregion
        #region Logging Functions  

        public static void SetLogging(bool bEnableLogging)
        {
            _EnableLogging = bEnableLogging;
        }

        private static void EnableLogging()
        {
        }

        // ALL LOGGING SHOULD BE DONE BY USING THESE WRAPPER FUNCTIONS ONLY
        public static void LogError(string sText)
        {
            if (_EnableLogging == false) { return; }
            UtilityFunctions.NLogger.Info(sText);
        }

        public static void LogError(string sLog, params object[] args)
        {
            if (_EnableLogging == false) { return; }
            UtilityFunctions.NLogger.Info(sLog, args);
        }

        public static void LogInfo(string sText)
        {
             if (_EnableLogging == false) { return; }
             NLogger.Info(sText);
        }

        public static void LogInfo(string sLog, params object[] args)
        {
            if (_EnableLogging == false) { return; }
            UtilityFunctions.NLogger.Info(sLog, args);
        }

        public static void LogWarn(string sText)
        {
            if (_EnableLogging == false) { return; }    
            UtilityFunctions.NLogger.Info(sText);
        }

        public static void LogWarn(string sLog, params object[] args)
        {
            if (_EnableLogging == false) { return; }
            UtilityFunctions.NLogger.Info(sLog, args);
        }
        #endregion
        /// <summary>
        /// Trims surrounding whitespace, then doubles each single quote so the text can sit inside
        /// a quoted SQL literal; e.g. " it's " becomes "it''s". A null argument throws
        /// NullReferenceException from Trim.
        /// </summary>
        public static string SQLSafe(string sText)
        {
            return sText.Trim().Replace("'", "''");
        }

        /// <summary>
        /// This function generates a random numeric string of length 9. 
        /// Locks the shared random generator [lock (_RandomNum)] while generating.
        /// </summary>
        /// <returns></returns>
        public static string GenerateAutoNumber()
        {
            // Random is not thread-safe, so concurrent callers are serialized on the shared
            // instance, and the nine draws of one number stay together.
            lock (_RandomNum)
            {
                const string s = "0123456789";
                var autoNum = new char[9];

                for (var p = 0; p < 9; p++)
                {
                    // NextDouble is in [0,1), so ten times it lies in [0,10) and the cast
                    // truncates it to an index from 0 to 9; e.g. 0.73 gives 7.3, index 7, digit
                    // '7'. Leading zeros are kept, so "004518273" is a possible result.
                    autoNum[p] = s[(int)(s.Length * _RandomNum.NextDouble())]; 
                }

                return new string(autoNum);
            }
        }
        
        /// <summary>
        /// Configures NLog lazily on the first write. Whichever of init or setPathFileName runs
        /// first sets initialized, and later writes reuse that configuration.
        /// </summary>
        private class NLogger
        {
            static NLog.Logger logger = LogManager.GetCurrentClassLogger();
            static bool initialized = false;

            /// <summary>
            /// Replaces the whole NLog configuration with a single file target at the given path,
            /// for all levels and with no archiving. If called after a write has already run init,
            /// it overrides that target.
            /// </summary>
            public static void setPathFileName(string path)
            {
                var config = new NLog.Config.LoggingConfiguration();
                var logfile = new NLog.Targets.FileTarget("logfile") { FileName = path, Layout = "${longdate} ${level} ${message}" };
                config.AddTarget(logfile);
                config.AddRuleForAllLevels(logfile);
                NLog.LogManager.Configuration = config;
                initialized = true;
            }

            public static void init()
            {
                var config = new NLog.Config.LoggingConfiguration();
                // ${basedir} puts the file beside the application. Once the file passes
                // 100,000,000 bytes it is archived with date-based numbering, and CreateDirs
                // creates any missing folder.
                var logfile = new NLog.Targets.FileTarget("logfile") { FileName = "${basedir}/Velocity_DG_Adapter_Log.txt", Layout = "${longdate} ${level} ${message}",
                    CreateDirs = true, ArchiveAboveSize = 100000000L, ArchiveNumbering = NLog.Targets.ArchiveNumberingMode.Date };

                config.AddTarget(logfile);
                config.AddRuleForAllLevels(logfile);
                NLog.LogManager.Configuration = config;
                initialized = true;
            }

            public static void Error(string message, params object[] args)
            {
                if (!initialized)
                {
                    init();
                }
                logger.Error(message, args);
            }
            public static void Error(string message)
            {
                if (!initialized)
                {
                    init();
                }
                logger.Error(message);
            }

            public static void Info(string message, params object[] args)
            {
                if (!initialized)
                {
                    init();
                }
                logger.Info(message, args);
            }

            public static void Info(string message)
            {
                if (!initialized)
                {
                    init();
                }
                logger.Info(message);
            }

            /// <summary>
            /// Exceptions from flushing are discarded, so a logging failure never reaches the
            /// caller.
            /// </summary>
            public static void Flush()
            {
                try
                {
                    NLog.LogManager.Flush();
                } catch (Exception)
                {

                }
            }
        }
    }
}
