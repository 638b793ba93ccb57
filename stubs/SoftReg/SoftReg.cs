// Stand-in for the maker's licence library SellaVia.SoftReg. The check stays in force: every
// licence answers "not registered", no key is accepted and the remaining term is 0 days.
using System;

namespace SellaVia.SoftReg
{
    public interface IHDSoftReg
    {
        string Requestkey { get; }
        string Answerkey { get; set; }
        DateTime ExpirationDate { get; }
        int RemainingTerm { get; }
        bool IsOk { get; }
        bool IsDateOk { get; }
        bool IsKeysOk { get; }
        bool Check();
        bool Check(string answerKey);
        bool CheckFromSettings();
        void Save();
    }

    public interface IHDSoftReg3rdParty : IHDSoftReg
    {
        string ProgramName3rdParty { get; }
    }

    /// <summary>Creates the licence of the program; without arguments it returns the one created last.</summary>
    public static class SRFactory
    {
        private static IHDSoftReg3rdParty s_current = new NotRegistered(string.Empty);

        public static IHDSoftReg SoftReg()
        {
            return s_current;
        }

        public static IHDSoftReg SoftReg(string programID, string key)
        {
            return SoftReg(programID, key, string.Empty);
        }

        public static IHDSoftReg3rdParty SoftReg(string programID, string key, string programName3rdParty)
        {
            s_current = new NotRegistered(programName3rdParty);
            return s_current;
        }

        private sealed class NotRegistered : IHDSoftReg3rdParty
        {
            public NotRegistered(string programName3rdParty)
            {
                ProgramName3rdParty = programName3rdParty ?? string.Empty;
            }

            public string ProgramName3rdParty { get; }
            public string Requestkey => string.Empty;
            public string Answerkey { get; set; } = string.Empty;
            public DateTime ExpirationDate => DateTime.Today;
            public int RemainingTerm => 0;
            public bool IsOk => false;
            public bool IsDateOk => false;
            public bool IsKeysOk => false;
            public bool Check() => false;
            public bool Check(string answerKey) => false;
            public bool CheckFromSettings() => false;
            public void Save() { }
        }
    }
}
