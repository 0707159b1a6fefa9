// The members of cReg that cReg.cs calls, or its callers use, and that it lacks; written from
// those calls and their names.
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Security.Cryptography;
using System.Text;
using Microsoft.Win32;

namespace EncryptData
{
    public partial class cReg
    {
        /// <summary>
        /// Stand-in for the lookup of cReg's hidden strings; none of them is decoded here. It returns
        /// a fixed text made from n alone (the same n always gives the same text), so that paths,
        /// registry names and record separators agree between writer and reader. The text is n's
        /// base-4 digits written with "[],;" between "(" and ")": a letter, digit, ".", "_", "-",
        /// "+" or "@" (what e-mail addresses, numbers and keys hold) never occurs in it, and "("
        /// opens every such text, so one separator is never found inside another or inside a field.
        /// </summary>
        private static string ρ(int n)
        {
            StringBuilder text = new StringBuilder("(");
            for (uint v = unchecked((uint)n); v != 0 || text.Length == 1; v >>= 2)
                text.Append("[],;"[(int)(v & 3)]);
            return text.Append(')').ToString();
        }

        /// <summary>
        /// Reads the licence file. A full record whose key holds for its e-mail, name and options
        /// ends trial mode. Otherwise (no file, an unreadable one, or a trial record) the copy runs
        /// as a trial counted from the install date that the first run records in the registry.
        /// </summary>
        private bool GetRegModel()
        {
            string record = this.DecryptData(this.UseFileRecord(this.LicFileName).ToCharArray());
            string[] fields = record.Split(new string[] { ρ(-1348857652) }, 8, StringSplitOptions.None);
            try
            {
                if (record.StartsWith(ρ(-1348856395)))
                    this.m_TrialDays = Conversions.ToInteger(fields[0].Substring(ρ(-1348856395).Length));
                else if (fields.Length == 8 && this.KeyHolds(fields[1], fields[0], fields[7], Conversions.ToLong(fields[3])))
                {
                    this.m_RegisteredEmail = fields[0];
                    this.m_RegID = fields[1];
                    this.m_dbDaysTrial = Conversions.ToInteger(fields[2]);
                    this.m_AllowedOptions = Conversions.ToInteger(fields[3]);
                    this.m_Remarks = fields[7];
                    this.m_RegisteredName = fields[7];
                    this.m_IsTrial = false;
                    this.m_liErrorCode = RegKeyErrorCodes.success;
                    return true;
                }
                else if (record.Length > 0)
                    this.m_liErrorCode = RegKeyErrorCodes.LicFileError;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                this.m_liErrorCode = RegKeyErrorCodes.LicFileError;
                ProjectData.ClearProjectError();
            }

            object installed = null;
            RegistryKey reg = Registry.CurrentUser.OpenSubKey(ρ(-1348857609));
            if (reg != null)
            {
                installed = reg.GetValue(this.m_GroupNameProduct + ρ(-1348857227));
                reg.Close();
            }
            if (installed == null && this.RegWriteInstDate())
                installed = DateAndTime.Now.ToFileTime();
            long fileTime;
            long.TryParse(Conversions.ToString(installed), out fileTime);
            int days = (DateAndTime.Today - DateTime.FromFileTime(fileTime).Date).Days;
            // A clock set back before the install date ends the trial as well.
            this.m_RestDays = this.m_TrialDays - (days < 0 ? this.m_TrialDays : days);
            if (this.m_RestDays <= 0)
                this.m_liErrorCode = RegKeyErrorCodes.TrialExpired;
            return false;
        }

        /// <summary>
        /// This product's key rule: the key is the first 10 bytes, in hex, of the keyed hash
        /// (HMAC-SHA256 under the secret id string) of the e-mail, the name and the product group.
        /// </summary>
        private bool KeyHolds(string key, string email, string name, long groupProduct)
        {
            using (HMACSHA256 mac = new HMACSHA256(Encoding.Unicode.GetBytes(this.m_SecretIDString ?? string.Empty)))
            {
                byte[] hash = mac.ComputeHash(Encoding.Unicode.GetBytes(email + ρ(-1348857652) + name + ρ(-1348857652) + Conversions.ToString(groupProduct)));
                return string.Equals(key, BitConverter.ToString(hash, 0, 10).Replace("-", string.Empty), StringComparison.OrdinalIgnoreCase);
            }
        }

        /// <summary>
        /// Takes a key that this product's rule accepts for the e-mail, name and GroupProduct, saves
        /// the licence (UpdateDB) and leaves trial mode. Any other key returns False (wrongkey).
        /// </summary>
        public bool Register(string key, string email, string name, string sParamsToSignAndUpdateAfterRegistration)
        {
            if (!this.KeyHolds(key, email, name, this.m_GroupProduct))
            {
                this.m_liErrorCode = RegKeyErrorCodes.wrongkey;
                return false;
            }
            this.m_RegisteredEmail = email;
            this.m_RegID = key;
            this.m_dbDaysTrial = this.m_TrialDays;
            this.m_AllowedOptions = (int)this.m_GroupProduct;
            this.m_AdditionalInfo = this.GetCompleteID();
            this.m_Remarks = name;
            this.m_RegisteredName = name;
            if (!this.UpdateDB(sParamsToSignAndUpdateAfterRegistration))
            {
                this.m_liErrorCode = RegKeyErrorCodes.LicFileWriteError;
                return false;
            }
            this.m_IsTrial = false;
            this.m_liErrorCode = RegKeyErrorCodes.success;
            return true;
        }

        /// <summary>True when a valid licence covers every option of GroupProduct.</summary>
        public bool IsRegistered
        {
            get
            {
                return !this.m_IsTrial && (this.m_AllowedOptions & this.m_GroupProduct) == this.m_GroupProduct;
            }
        }

        /// <summary>The licensed product group, for the "Module:" box of the information dialog.</summary>
        public string ShowRegistrationInformationGroupProduct()
        {
            return this.m_GroupNameProduct;
        }

        private sealed partial class cMachineID
        {
            /// <summary>Splits the machine id into the ten parts that ToString joins.</summary>
            public string CompleteId
            {
                set
                {
                    string[] part = new string[10];
                    for (int i = 0; i < 10; i++)
                        part[i] = value.Substring(i * value.Length / 10, (i + 1) * value.Length / 10 - i * value.Length / 10);
                    this.m_IdPart1 = part[0];
                    this.m_IdPart2 = part[1];
                    this.m_IdPart3 = part[2];
                    this.m_IdPart4 = part[3];
                    this.m_IdPart5 = part[4];
                    this.m_IdPart6 = part[5];
                    this.m_IdPart7 = part[6];
                    this.m_IdPart8 = part[7];
                    this.m_IdPart9 = part[8];
                    this.m_IdPart10 = part[9];
                }
            }
        }
    }
}
