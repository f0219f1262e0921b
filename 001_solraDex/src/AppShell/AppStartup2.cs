using System;
using System.Data;
using System.Drawing;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace AppShell
{
    [StandardModule]
    internal sealed partial class AppStartup2
    {
        /// <summary>
        /// Integer values used for the enabled and disabled states.
        /// </summary>
        public const int EnabledFlag = 1;
        public const int DisabledFlag = 0;
        public const string ProductName = "solraDex";
        /// <summary>
        /// Filled in by LoadLicenseStatus, and stays null until that method runs.
        /// </summary>
        public static License LicenseInfo;
        public const string ProductDmsName = "solraDex_DMS";
        public static object SessionState;
        public static System.Windows.Forms.Form MainForm;
        public static string UserName;
        public static string ServerName;
        public static string DatabaseName;
        public static Color HighlightColor;
        private static string _licenseKey;
        private static string _licenseOwner;
        private static string _licenseProduct;
        private static string _licenseExpiry;
        private static bool _trialMode;
        private static bool _isRegistered;
        private static string _backupFolder;
        private static string _currency;
        private static string _supportContact;
        public static string ProductKey;
        public static string LicenseServer;
        public static string GetLicenseKey()
        {
            return _licenseKey;
        }
        public static void SetLicenseKey(string value)
        {
            _licenseKey = value;
        }
        public static string GetLicenseOwner()
        {
            return _licenseOwner;
        }
        public static void SetLicenseOwner(string value)
        {
            _licenseOwner = value;
        }
        public static string GetLicenseProduct()
        {
            return _licenseProduct;
        }
        public static void SetLicenseProduct(string value)
        {
            _licenseProduct = value;
        }
        public static string GetLicenseExpiry()
        {
            return _licenseExpiry;
        }
        public static void SetLicenseExpiry(string value)
        {
            _licenseExpiry = value;
        }
        public static bool GetIsRegistered()
        {
            return _isRegistered;
        }
        public static void SetIsRegistered(bool value)
        {
            _isRegistered = value;
        }
        public static string GetBackupFolder()
        {
            return _backupFolder;
        }
        public static void SetBackupFolder(string value)
        {
            _backupFolder = value;
        }
        public static string Currency
        {
            get
            {
                return _currency;
            }
            set
            {
                _currency = value;
            }
        }
        public static bool GetTrialMode()
        {
            return _trialMode;
        }
        public static void SetTrialMode(bool value)
        {
            _trialMode = value;
        }
        public static string GetSupportContact()
        {
            return _supportContact;
        }
        public static void SetSupportContact(string value)
        {
            _supportContact = value;
        }
        public static void ShowWelcomeSplash()
        {
            ApplicationRoot.WindowRegistry.WindowSet.frmWelcomeSplash.Show();
        }
        /// <summary>
        /// Returns true when the text contains any of four keywords. The match is binary, so it is
        /// case-sensitive and "masa" does not match "Masa". InStr returns zero for a null or empty
        /// string, so these inputs give false.
        /// </summary>
        public static bool ContainsBlockedText(string text)
        {
            if (Strings.InStr(text, "Masa", CompareMethod.Binary) > 0)
            {
                return true;
            }
            if (Strings.InStr(text, "Dolap", CompareMethod.Binary) > 0)
            {
                return true;
            }
            if (Strings.InStr(text, "Karye", CompareMethod.Binary) > 0)
            {
                return true;
            }
            if (Strings.InStr(text, "Çekmece", CompareMethod.Binary) > 0)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Calls Replace on the string through late binding, so the overload is picked at run
        /// time: each "Masa" in the text is replaced by the second string.
        /// </summary>
        public static string ReadObjectText(string text)
        {
            return Conversions.ToString(RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(text, null, "Replace", new object[2]
            {
        "Masa",
        StringTable.StringTable.e6FBeOXFMA(780)
            }, null, null, null)));
        }
        public static void DoNothing()
        {
        }
        /// <summary>
        /// Clears MainForm first. Both startup modes then choose the same main form, and any other
        /// mode leaves MainForm null. An error while building the form is shown in a message box
        /// and not rethrown.
        /// </summary>
        public static void ShowMainFormFor(StartupMode mode)
        {
            try
            {
                MainForm = null;
                switch (mode)
                {
                    case StartupMode.Standard:
                        MainForm = ApplicationRoot.WindowRegistry.WindowSet.frmMain;
                        break;
                    case StartupMode.Alternate:
                        MainForm = ApplicationRoot.WindowRegistry.WindowSet.frmMain;
                        break;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Hata");
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Checks the text against a chain of furniture keywords and returns true at the first
        /// match. The search is case-sensitive. "Masa" is tested twice, and both "Cekmece" and
        /// "Çekmece" are checked so the word is found with or without the cedilla.
        /// </summary>
        public static bool HasEnabledKeyword(string text, bool stopEarly)
        {
            bool found = false;
            bool result;
            try
            {
                if (Strings.InStr(text, "Masa", CompareMethod.Binary) > 0)
                {
                    found = true;
                    result = found;
                }
                else
                {
                    if (Strings.InStr(text, "Dolap", CompareMethod.Binary) > 0)
                    {
                        found = true;
                        result = found;
                    }
                    else
                    {
                        if (Strings.InStr(text, "Karye", CompareMethod.Binary) > 0)
                        {
                            found = true;
                            result = found;
                        }
                        else
                        {
                            if (Strings.InStr(text, "Yatak", CompareMethod.Binary) > 0)
                            {
                                found = true;
                                result = found;
                            }
                            else
                            {
                                if (Strings.InStr(text, "Koltuk", CompareMethod.Binary) > 0)
                                {
                                    found = true;
                                    result = found;
                                }
                                else
                                {
                                    if (Strings.InStr(text, "Sehpa", CompareMethod.Binary) > 0)
                                    {
                                        found = true;
                                        result = found;
                                    }
                                    else
                                    {
                                        if (Strings.InStr(text, "Raf", CompareMethod.Binary) > 0)
                                        {
                                            found = true;
                                            result = found;
                                        }
                                        else
                                        {
                                            if (Strings.InStr(text, "Ayna", CompareMethod.Binary) > 0)
                                            {
                                                found = true;
                                                result = found;
                                            }
                                            else
                                            {
                                                if (Strings.InStr(text, "Mermer", CompareMethod.Binary) > 0)
                                                {
                                                    found = true;
                                                    result = found;
                                                }
                                                else
                                                {
                                                    if (Strings.InStr(text, "Cekmece", CompareMethod.Binary) > 0)
                                                    {
                                                        found = true;
                                                        result = found;
                                                    }
                                                    else
                                                    {
                                                        if (Strings.InStr(text, "TV", CompareMethod.Binary) > 0)
                                                        {
                                                            found = true;
                                                            result = found;
                                                        }
                                                        else
                                                        {
                                                            if (Strings.InStr(text, "Komod", CompareMethod.Binary) > 0)
                                                            {
                                                                found = true;
                                                                result = found;
                                                            }
                                                            else
                                                            {
                                                                if (Strings.InStr(text, "Yemek", CompareMethod.Binary) > 0)
                                                                {
                                                                    found = true;
                                                                    result = found;
                                                                }
                                                                else
                                                                {
                                                                    if (Strings.InStr(text, "Çekmece", CompareMethod.Binary) > 0)
                                                                    {
                                                                        found = true;
                                                                        result = found;
                                                                    }
                                                                    else
                                                                    {
                                                                        if (Strings.InStr(text, "Bekleme", CompareMethod.Binary) > 0)
                                                                        {
                                                                            found = true;
                                                                            result = found;
                                                                        }
                                                                        else
                                                                        {
                                                                            if (Strings.InStr(text, "Döner", CompareMethod.Binary) > 0)
                                                                            {
                                                                                found = true;
                                                                                result = found;
                                                                            }
                                                                            else
                                                                            {
                                                                                if (Strings.InStr(text, "Masa", CompareMethod.Binary) > 0)
                                                                                {
                                                                                    found = true;
                                                                                    result = found;
                                                                                }
                                                                                else
                                                                                {
                                                                                    if (Strings.InStr(text, "Çalı", CompareMethod.Binary) > 0)
                                                                                    {
                                                                                        found = true;
                                                                                        result = found;
                                                                                    }
                                                                                    else
                                                                                    {
                                                                                        if (Strings.InStr(text, "Gard", CompareMethod.Binary) > 0)
                                                                                        {
                                                                                            found = true;
                                                                                            result = found;
                                                                                        }
                                                                                        else
                                                                                        {
                                                                                            if (Strings.InStr(text, "Kapı", CompareMethod.Binary) > 0)
                                                                                            {
                                                                                                found = true;
                                                                                                result = found;
                                                                                            }
                                                                                            else
                                                                                            {
                                                                                                if (Strings.InStr(text, "Gömme", CompareMethod.Binary) > 0)
                                                                                                {
                                                                                                    found = true;
                                                                                                    result = found;
                                                                                                }
                                                                                                else
                                                                                                {
                                                                                                    if (Strings.InStr(text, "Giriş", CompareMethod.Binary) > 0)
                                                                                                    {
                                                                                                        found = true;
                                                                                                        result = found;
                                                                                                    }
                                                                                                    else
                                                                                                    {
                                                                                                        if (Strings.InStr(text, "Karyola", CompareMethod.Binary) > 0)
                                                                                                        {
                                                                                                            found = true;
                                                                                                            result = found;
                                                                                                        }
                                                                                                        else
                                                                                                        {
                                                                                                            if (Strings.InStr(text, "Komidin", CompareMethod.Binary) > 0)
                                                                                                            {
                                                                                                                found = true;
                                                                                                                result = found;
                                                                                                            }
                                                                                                            else
                                                                                                            {
                                                                                                                if (Strings.InStr(text, "Kanepe", CompareMethod.Binary) > 0)
                                                                                                                {
                                                                                                                    found = true;
                                                                                                                    result = found;
                                                                                                                }
                                                                                                                else
                                                                                                                {
                                                                                                                    if (Strings.InStr(text, "Konsol", CompareMethod.Binary) > 0)
                                                                                                                    {
                                                                                                                        found = true;
                                                                                                                        result = found;
                                                                                                                    }
                                                                                                                    else
                                                                                                                    {
                                                                                                                        if (Strings.InStr(text, "Panel", CompareMethod.Binary) > 0)
                                                                                                                        {
                                                                                                                            found = true;
                                                                                                                            result = found;
                                                                                                                        }
                                                                                                                        else
                                                                                                                        {
                                                                                                                            if (Strings.InStr(text, StringTable.StringTable.e6FBeOXFMA(918), CompareMethod.Binary) > 0)
                                                                                                                            {
                                                                                                                                found = true;
                                                                                                                                result = found;
                                                                                                                            }
                                                                                                                            else
                                                                                                                            {
                                                                                                                                // When stopEarly is true, the search stops here and the last
                                                                                                                                // three keywords are never checked. Those keywords
                                                                                                                                // are only tested when stopEarly is false.
                                                                                                                                if (stopEarly)
                                                                                                                                {
                                                                                                                                    result = found;
                                                                                                                                }
                                                                                                                                else
                                                                                                                                {
                                                                                                                                    if (Strings.InStr(text, "Çerçeve", CompareMethod.Binary) > 0)
                                                                                                                                    {
                                                                                                                                        found = true;
                                                                                                                                        result = found;
                                                                                                                                    }
                                                                                                                                    else
                                                                                                                                    {
                                                                                                                                        if (Strings.InStr(text, "Pencere", CompareMethod.Binary) > 0)
                                                                                                                                        {
                                                                                                                                            found = true;
                                                                                                                                            result = found;
                                                                                                                                        }
                                                                                                                                        else
                                                                                                                                        {
                                                                                                                                            if (Strings.InStr(text, "Top Sürme", CompareMethod.Binary) > 0)
                                                                                                                                            {
                                                                                                                                                found = true;
                                                                                                                                                result = found;
                                                                                                                                            }
                                                                                                                                            else
                                                                                                                                            {
                                                                                                                                                result = found;
                                                                                                                                            }
                                                                                                                                        }
                                                                                                                                    }
                                                                                                                                }
                                                                                                                            }
                                                                                                                        }
                                                                                                                    }
                                                                                                                }
                                                                                                            }
                                                                                                        }
                                                                                                    }
                                                                                                }
                                                                                            }
                                                                                        }
                                                                                    }
                                                                                }
                                                                            }
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // If an error occurs, it is shown in a message box and the method returns the
                // value of found at that moment, which is false unless a match was already set.
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Hata");
                ProjectData.ClearProjectError();
                result = found;
            }
            return result;
        }

        /// <summary>
        /// Loads the licence from the local SQLite store and turns its type into a number in
        /// elapsedTicks. An empty type gives 0, Trial-14 gives 1, Trial gives 2, Individual gives
        /// 3, Corporate gives 4 and MultiDepth gives 5.
        /// </summary>
        public static void LoadLicenseStatus()
        {
            string keytype = "";
            string activatekey = "";
            string kidlicencekey = "";
            try
            {
                string AssemblyKey;
                AssemblyKey = "";
                keytype = "";
                activatekey = "";
                // The key is the run-model prefix followed by the literal text "kidlicencekey".
                // The assembly key, key type and activation key are all passed in as empty
                // strings.
                kidlicencekey = (LicenseConfig.clsrunmodel.original + "kidlicencekey");
                License.edbtype dbtype = License.edbtype.sqlite;
                LicenseInfo = new License(AssemblyKey, kidlicencekey, keytype, activatekey, dbtype, "destmcbox");
                LicenseInfo.LoadValues();
                string LicenseType = LicenseInfo.LicenseType;
                // This is an ordinal comparison that respects case, so "trial" does not match
                // "Trial".
                if (Operators.CompareString(LicenseType, "", false) == 0)
                {
                    ReportDates.ReportHelpers.elapsedTicks = 0L;
                }
                else
                {
                    if (Operators.CompareString(LicenseType, "Trial-14", false) == 0)
                    {
                        ReportDates.ReportHelpers.elapsedTicks = 1L;
                    }
                    else
                    {
                        if (Operators.CompareString(LicenseType, "Trial", false) == 0)
                        {
                            ReportDates.ReportHelpers.elapsedTicks = 2L;
                        }
                        else
                        {
                            if (Operators.CompareString(LicenseType, "Individual", false) == 0)
                            {
                                ReportDates.ReportHelpers.elapsedTicks = 3L;
                            }
                            else
                            {
                                if (Operators.CompareString(LicenseType, "Corporate", false) == 0)
                                {
                                    ReportDates.ReportHelpers.elapsedTicks = 4L;
                                }
                                else
                                {
                                    if (Operators.CompareString(LicenseType, "MultiDepth", false) == 0)
                                    {
                                        ReportDates.ReportHelpers.elapsedTicks = 5L;
                                    }
                                    else
                                    {
                                        // Any unknown type only shows a message, and elapsedTicks
                                        // keeps whatever value it had before.
                                        Interaction.MsgBox("Hatali anahtar. Lisans anahtarinizi destek@vendor.example adresinden ya da +90 000 000 00 00 numarali telefondan edininiz.", MsgBoxStyle.Critical, "Sistemden Çıkılacak.");
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Hata");
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// UseShellExecute lets the file open in the program registered for its type, not only in
        /// executables. The window style is a request to open maximised.
        /// </summary>
        public static void OpenFileExternally(string filePath)
        {

            try
            {
                ProcessStartInfo processStartInfo = new ProcessStartInfo();
                processStartInfo.FileName = filePath;
                
                processStartInfo.UseShellExecute = true;
                processStartInfo.WindowStyle = ProcessWindowStyle.Maximized;
                // The process that Start returns is disposed at once.
                Process.Start(processStartInfo)?.Dispose();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Hata");
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Reads a single value from the local database and stores it as the backup folder. A
        /// DBNull result becomes an empty string. On failure, a message is shown and the backup
        /// folder is left unchanged.
        /// </summary>
        public static void LoadBackupFolder()
        {
            try
            {
                // The query text is built from string-table pieces ending in the number 3. It
                // differs from the currency query only in its middle piece and its final number.
                string value = Conversions.ToString(clsDataStore.Access.GetSingleValue(StringTable.StringTable.e6FBeOXFMA(1332) + ClsFieldParser.FieldIsNull(StringTable.StringTable.e6FBeOXFMA(1350), "") + StringTable.StringTable.e6FBeOXFMA(1370) + "3"));
                // Conversions.ToString already turns DBNull into an empty string, so when this
                // check runs, value is always a string.
                string text = Conversions.ToString(Interaction.IIf(Information.IsDBNull(value), "", value));
                SetBackupFolder(text);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Hata");
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Works the same way as LoadBackupFolder, but uses a different middle piece and the number
        /// 2, and stores the result in Currency.
        /// </summary>
        public static void LoadCurrency()
        {
            try
            {
                string value = Conversions.ToString(clsDataStore.Access.GetSingleValue(StringTable.StringTable.e6FBeOXFMA(1332) + ClsFieldParser.FieldIsNull(StringTable.StringTable.e6FBeOXFMA(1350), "") + StringTable.StringTable.e6FBeOXFMA(1454) + "2"));
                string text = Conversions.ToString(Interaction.IIf(Information.IsDBNull(value), "", value));
                AppStartup2.Currency = text;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Hata");
                ProjectData.ClearProjectError();
            }
        }
    }
}
