// Stand-in for SKCLNET, the outside licence-file component (LFile) that the licence classes of
// TelmeVan derive from. The real component reads vendor-encrypted licence files and checks trigger
// codes; neither can be had here. This stand-in keeps the strings and values that are set on it in
// memory and never grants a licence: a licence file is never read (the Error event is raised), no
// user option (feature) is ever on, every trigger code is refused, and the product counts as a demo.
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace SKCLNET
{
    public enum SKGETVARNUM { GV_VAR_2_INTERNAL = 2 }

    public enum SKCFG_VAR_2 { all = -1 }

    public class LFile : Component
    {
        public delegate void __Delegate_Error();

        public event __Delegate_Error Error;

        private string _lfName = "";
        private readonly Dictionary<int, string> _userStrings = new Dictionary<int, string>();
        private readonly Dictionary<object, object> _vars = new Dictionary<object, object>();

        public string LFPassword { get; set; }
        public int CPAlgorithm { get; set; }
        public int CPFlags { get; set; }
        public string CPAlgorithmDrive { get; set; }
        public int CPCompNo { get { return 0; } }
        public string SemPath { get; set; }
        public string SemPrefix { get; set; }
        public int TCRegKey2Seed { get; set; }
        public int TCSeed { get; set; }
        public int TCSessionCode { get { return 0; } }
        public bool EZTrial { get; set; }
        public string LastErrorString { get; private set; } = "";
        public string ExpireMode { get; set; } = "";
        public string ExpireDateSoft { get; set; } = "";
        public bool IsDemo { get { return true; } }
        public int FloatingUsersAllowed { get; set; }

        /// <summary>Opening a licence file always fails here: no licence format can be read.</summary>
        public string LFName
        {
            get { return _lfName; }
            set
            {
                _lfName = value ?? "";
                if (_lfName.Length > 0)
                    Fail("The licence file " + _lfName + " cannot be opened.");
            }
        }

        private void Fail(string message)
        {
            LastErrorString = message;
            Error?.Invoke();
        }

        public bool Redir(string folder) { return false; }
        public int SemTest() { return 0; }
        public void SemClose() { }

        /// <summary>No activation dialog here: it reports a cancel (0).</summary>
        public int ShowEZTriggerDlg(int flags, ref int value) { return 0; }

        /// <summary>Every trigger code is refused: the callers read 0 as a rejected code.</summary>
        public int TCode(int regKey1, int regKey2, int guiCode, int compNo, ref int value)
        {
            LastErrorString = "Trigger code refused.";
            return 0;
        }

        public string GetUserString(int index)
        {
            string s;
            return _userStrings.TryGetValue(index, out s) ? s : "";
        }

        public void SetUserString(int index, string value) { _userStrings[index] = value; }

        /// <summary>No licence file is read, so no option is granted, whatever was set.</summary>
        public bool GetUserOption(int index) { return false; }

        public void SetUserOption(int index, bool value) { }

        public string GetVarChar(object field) { object o; return _vars.TryGetValue(field, out o) ? (string)o : ""; }
        public void SetVarChar(object field, string value) { _vars[field] = value; }
        /// <summary>Fills month, day and year from a date set before; returns 0 when found, else 1.</summary>
        public int GetVarDate(object field, ref int month, ref int day, ref int year)
        {
            object o;
            if (!_vars.TryGetValue(field, out o)) return 1;
            var d = (DateTime)o;
            month = d.Month; day = d.Day; year = d.Year;
            return 0;
        }
        public void SetVarDate(object field, int month, int day, int year) { _vars[field] = new DateTime(year, month, day); }
        public void SetVarNum(SKGETVARNUM field, int value) { _vars[field] = value; }

        public void SuspendLayout() { }
        public void ResumeLayout(bool performLayout) { }
    }
}
