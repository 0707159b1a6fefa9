/*
 * Keeps a product's license and trial state in an encrypted file and in registry values under the
 * current user. The constructors pick a folder for the file from the deployment data directory,
 * local application data, the app config folder or a caller path, and create it if missing. Three
 * of them then call GetRegModel, while the four-argument one writes a new trial record at once.
 * Records are fields joined by a separator, turned into characters by EncryptData and written as
 * ASCII to m_FileDest + m_LicFile. DecryptData and UseFileRecord are the reading side, and
 * Decripta resolves built-in constants with fixed key material that needs no instance state.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Configuration;
using System.Text;
using System.Deployment.Application;
using System.Runtime.CompilerServices;
using BRAREREL.CF;
using System.IO;
using Microsoft.Win32;
namespace EncryptData
{
	[ System.Runtime.InteropServices.ComVisible( false ) ]
	public partial class cReg
	{
      
		#region Error Codes
		/// <summary>
		/// Each nonzero code is a distinct bit (1, 2, 4 … 256), so codes could be OR-ed into one
		/// value, while 0 means no error.
		/// </summary>
		public enum RegKeyErrorCodes
		{
			success = 0,
			wrongkey = 1,
			wrongoldkey = 2,
			cannotencrypt = 4,
			cannotdecrypt = 8,
			TrialExpired = 16,
			RegistryWriteError = 32,
			LicFileWriteError = 64,
			LicFileError = 128,
			usingaftertrial = 256
		}
		#endregion
		
		#region Internal Class Vars
		private string m_RegisteredName;
        private int m_RestDays;
		private string m_SecrectBytesEncryptBMP;
		private int m_AllowedOptions;
		private string m_SecretIDString;
		private string m_EncSecretId;
		private string m_EncSecretBytes;
		/// <summary>
		/// Folder of the license file, ending with the separator appended in every constructor, so
		/// it can be joined straight to m_LicFile.
		/// </summary>
		private string m_FileDest;
		private string m_LicFile;
		private string m_GroupNameProduct;
		private long m_GroupProduct;
		private int m_TrialDays;
		/// <summary>
		/// Set to 1 by every constructor and written as the second field of the trial record built
		/// in the four-argument constructor.
		/// </summary>
		private int m_SJBy;
		private Boolean m_IsTrial;
		private string m_RegisteredEmail;
		private string m_RegID;
		private string m_Remarks;
		private int m_dbDaysTrial;
		/// <summary>
		/// Its ToString output becomes the fifth field of the record UpdateDB builds, so it must be
		/// set before that branch runs.
		/// </summary>
		private cMachineID m_AdditionalInfo;
		private cReg.RegKeyErrorCodes m_liErrorCode;
        
		#endregion
        /// <summary>
        /// m_GroupNameProduct is not set here and stays null, so registry value names built from it
        /// start from a null name.
        /// </summary>
        public cReg()
        {
            // Decripta reads no instance fields, so it can run before the secret fields further
            // down are assigned.
            this.m_SecrectBytesEncryptBMP = this.Decripta(ρ(-1348857235));
            this.m_AllowedOptions = 0;
            this.m_LicFile = this.Decripta(ρ(-1348856860));
            this.m_TrialDays = 10;
            this.m_SJBy = 1;
            this.m_SecretIDString = ρ(-1348857033);
            this.m_EncSecretId = ρ(-1348856600);
            this.m_EncSecretBytes = ρ(-1348856814);
            this.m_IsTrial = true;
            this.m_RegisteredName = this.Decripta(ρ(-1348857837));
            string sVSTOPath;
            try
            {
                // CurrentDeployment throws when the app is not network deployed, and this check
                // avoids that. Any other failure falls to the catch, and the empty path it leaves
                // selects the config-folder fallback below.
                if (ApplicationDeployment.IsNetworkDeployed)
                    sVSTOPath = ApplicationDeployment.CurrentDeployment.DataDirectory;
                else
                    sVSTOPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + ρ(-1348856755);
            }
            catch (Exception ed)
            {
                ProjectData.SetProjectError(ed);
                sVSTOPath = string.Empty;
                ProjectData.ClearProjectError();
            }
            this.m_FileDest = sVSTOPath;

            // Keeps the folder without the separator suffix; this is the folder created below.
            // When it is empty, CreateDirectory throws and the error only reaches the message box.
            string fileLocationTmp = sVSTOPath;
            if (string.IsNullOrEmpty(this.m_FileDest))
            {
                try
                {
                    // FilePath is the path of the exe's .config file, so GetDirectoryName yields
                    // the folder that holds the program.
                    string AppConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).FilePath;
                    this.m_FileDest = Path.GetDirectoryName(AppConfig) + ρ(-1348856387);
                }
                catch (Exception ez)
                {
                    ProjectData.SetProjectError(ez);
                    Exception wex = ez;
                    // When even the config lookup fails, the license path rests on the separator
                    // suffix alone.
                    this.m_FileDest=ρ(-1348856387);
                    ProjectData.ClearProjectError();
                } 
            }
            else
                this.m_FileDest = this.m_FileDest + ρ(-1348856387);

            // CD file must be in a local folder
            if (!Directory.Exists(fileLocationTmp))
            {
                try
                {
                    Directory.CreateDirectory(fileLocationTmp);
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception ex1 = ex;
                    // The error is shown but not rethrown, so construction continues and later
                    // file writes may fail and return false.
                    Interaction.MsgBox(ex1.Message, MsgBoxStyle.Critical, null);
                    ProjectData.ClearProjectError();
                }
            }
            // Runs last, so it sees the final path and secret fields set above.
            this.GetRegModel();
        }
        
		/// <summary>
		/// Same steps as the default constructor, but it stores the product group and nests the
		/// local application data folder under that group name.
		/// </summary>
		public cReg(string groupNameProduct)
        {
            this.m_SecrectBytesEncryptBMP = this.Decripta(ρ(-1348857235));
            this.m_AllowedOptions = 0;
            this.m_LicFile = this.Decripta(ρ(-1348856860));
            this.m_TrialDays = 10;
            this.m_SJBy = 1;
            this.m_GroupNameProduct = groupNameProduct;
            this.m_SecretIDString = ρ(-1348857033);
            this.m_EncSecretId = ρ(-1348856600);
            this.m_EncSecretBytes = ρ(-1348856814);
            this.m_IsTrial = true;
            this.m_RegisteredName = this.Decripta(ρ(-1348857837));
            string sVSTOPath;
            try
            {
                if (ApplicationDeployment.IsNetworkDeployed)
                    sVSTOPath = ApplicationDeployment.CurrentDeployment.DataDirectory;
                else
                    sVSTOPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + ρ(-1348856387) + groupNameProduct;
            }
            catch (Exception ed)
            {
                ProjectData.SetProjectError(ed);
                sVSTOPath = string.Empty;
                ProjectData.ClearProjectError();
            }
            this.m_FileDest = sVSTOPath;

            string fileLocationTmp = sVSTOPath;
            if (string.IsNullOrEmpty(this.m_FileDest))
            {
                try
                {
                    string wAppConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).FilePath;
                    this.m_FileDest = Path.GetDirectoryName(wAppConfig) + ρ(-1348856387);
                }
                catch (Exception ez)
                {
                    ProjectData.SetProjectError(ez);
                    Exception wex = ez;
                    this.m_FileDest=ρ(-1348856387);
                    ProjectData.ClearProjectError();
                } 
            }
            else
                this.m_FileDest = this.m_FileDest + ρ(-1348856387);

            // CD file must be in a local folder
            if (!Directory.Exists(fileLocationTmp))
            {
                try
                {
                    Directory.CreateDirectory(fileLocationTmp);
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception ex1 = ex;
                    Interaction.MsgBox(ex1.Message, MsgBoxStyle.Critical, null);
                    ProjectData.ClearProjectError();
                }
            }

            this.GetRegModel();
        }
        /// <summary>
        /// Like the one-argument constructor, except the caller supplies the secret ID string
        /// instead of the built-in one.
        /// </summary>
        public cReg(string groupNameProduct, string secredIdString)
        {
            this.m_SecrectBytesEncryptBMP = this.Decripta(ρ(-1348857235));
            this.m_AllowedOptions = 0;
            this.m_LicFile = this.Decripta(ρ(-1348856860));
            this.m_TrialDays = 10;
            this.m_SJBy = 1;
            this.m_GroupNameProduct = groupNameProduct;
            this.m_SecretIDString = secredIdString;
            this.m_EncSecretId = ρ(-1348856600);
            this.m_EncSecretBytes = ρ(-1348856814);
            this.m_IsTrial = true;
            this.m_RegisteredName = this.Decripta(ρ(-1348857837));
            string sVSTOPath;
            try
            {
                if (ApplicationDeployment.IsNetworkDeployed)
                    sVSTOPath = ApplicationDeployment.CurrentDeployment.DataDirectory;
                else
                    sVSTOPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + ρ(-1348856387) + groupNameProduct;
            }
            catch (Exception ed)
            {
                ProjectData.SetProjectError(ed);
                sVSTOPath = string.Empty;
                ProjectData.ClearProjectError();
            }
            this.m_FileDest = sVSTOPath;

            string fileLocationTmp = sVSTOPath;
            if (string.IsNullOrEmpty(this.m_FileDest))
            {
                try
                {
                    string wAppConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).FilePath;
                    this.m_FileDest = Path.GetDirectoryName(wAppConfig) + ρ(-1348856387);
                }
                catch (Exception ez)
                {
                    ProjectData.SetProjectError(ez);
                    Exception wex = ez;
                    this.m_FileDest=ρ(-1348856387);
                    ProjectData.ClearProjectError();
                } 
            }
            else
                this.m_FileDest = this.m_FileDest + ρ(-1348856387);

            // CD file must be in a local folder
            if (!Directory.Exists(fileLocationTmp))
            {
                try
                {
                    Directory.CreateDirectory(fileLocationTmp);
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception ex1 = ex;
                    Interaction.MsgBox(ex1.Message, MsgBoxStyle.Critical, null);
                    ProjectData.ClearProjectError();
                }
            }

            this.GetRegModel();
        }
        /// <summary>
        /// Builds its own folder from fileDest and the group name, and writes a fresh trial record
        /// instead of calling GetRegModel. m_TrialDays first gets 10 and is then overwritten by
        /// trialDays.
        /// </summary>
        public cReg(string groupNameProduct, int trialDays, string secretIdString, string fileDest)
        {
            this.m_SecrectBytesEncryptBMP = this.Decripta(ρ(-1348857235));
            this.m_AllowedOptions = 0;
            this.m_LicFile = this.Decripta(ρ(-1348856860));
            this.m_TrialDays = 10;
            this.m_SJBy = 1;
            this.m_GroupNameProduct = groupNameProduct;
            this.m_SecretIDString = secretIdString;
            this.m_TrialDays = trialDays;
            this.m_EncSecretId = ρ(-1348856600);
            this.m_EncSecretBytes = ρ(-1348856814);
            // m_IsTrial becomes true only for a positive trialDays. For 0 or less it keeps the
            // bool default, false.
            if ((trialDays > 0))
                this.m_IsTrial = true;
            this.m_RegisteredName = this.Decripta(ρ(-1348857837));
            // Unlike the other constructors, the separator is already part of this path, so
            // fileLocationTmp and m_FileDest both end with it.
            string sVSTOPath = fileDest + ρ(-1348856387) + groupNameProduct + ρ(-1348856387);

            string fileLocationTmp = sVSTOPath;
            this.m_FileDest = sVSTOPath;

            // CD file must be in a local folder
            if (!Directory.Exists(fileLocationTmp))
            {
                try
                {
                    Directory.CreateDirectory(fileLocationTmp);
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception ex1 = ex;
                    Interaction.MsgBox(ex1.Message, MsgBoxStyle.Critical, null);
                    ProjectData.ClearProjectError();
                }
            }

            // With trialDays 30 the record is the prefix, then "30", the separator, "1" and the
            // separator. RegFileRecord overwrites any existing license file with it.
            string sData = ρ(-1348856395) + Conversions.ToString(this.m_TrialDays) + ρ(-1348857652) + Conversions.ToString(this.m_SJBy) + ρ(-1348857652);
            this.RegFileRecord(sData);
        }
        #region Public Methods and Props
        public long GroupProduct
        {
            get
            {
                return this.m_GroupProduct;
            }   
            set
            {
                this.m_GroupProduct = value;
            }
        }
		
		public string RegisteredEmail
		{
			get
			{
				return this.m_RegisteredEmail;
			}
		}
        
		/// <summary>
		/// With no argument it builds an eight-field record: email, registration ID, database trial
		/// days, allowed options, machine info, two literal zeros and remarks, joined by the
		/// separator. Any other string is encrypted and written as given.
		/// </summary>
		public Boolean UpdateDB(string sParamsToSignAndUpdateAfterRegistration = "")
		{
			string sData;
            // Binary comparison against the empty string; VB's CompareString counts a null
            // argument as empty too, so null also takes the built-record branch.
            if (Operators.CompareString(sParamsToSignAndUpdateAfterRegistration, string.Empty, false) == 0)
            {
                sData = this.m_RegisteredEmail + ρ(-1348857652) + this.m_RegID + ρ(-1348857652) + Conversions.ToString(this.m_dbDaysTrial) + ρ(-1348857652) + Conversions.ToString(this.m_AllowedOptions) + ρ(-1348857652) + this.m_AdditionalInfo.ToString() + ρ(-1348857652) + Conversions.ToString(0) + ρ(-1348857652) + Conversions.ToString(0) + ρ(-1348857652) + this.m_Remarks;
            }
            else
            {
                sData = sParamsToSignAndUpdateAfterRegistration;
            }
			return this.RegFileRecord(sData);
		}
            
		/// <summary>
		/// Short-circuit order matters: an empty array from a failed EncryptData returns false
		/// before the file is opened, so the existing license file is left untouched.
		/// </summary>
		private bool RegFileRecord(string sData)
		{
			char[] dataEncryptedToSave = this.EncryptData(sData);
			return (dataEncryptedToSave != null && dataEncryptedToSave.Length > 0 && this.RegWriteInFile(this.m_FileDest + this.m_LicFile, ref dataEncryptedToSave));
		}

		/// <summary>
		/// append is false, so every call replaces the whole file. ASCII encoding turns any
		/// non-ASCII character into '?'. Any IO error is swallowed and reported only as false.
		/// </summary>
		private Boolean RegWriteInFile(string filePath, ref char[] DataEncrypted)
		{
			try
			{
                System.IO.StreamWriter outtxtFile = new System.IO.StreamWriter(filePath, false, System.Text.Encoding.ASCII);
                outtxtFile.Write(DataEncrypted);        // Write the encrypted record
                outtxtFile.Close();
                outtxtFile.Dispose();
				return true;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception wex = ex;
				ProjectData.ClearProjectError();
				return false;
			}
		}
		
		/// <summary>
		/// A missing or unreadable file yields an empty string, the same as an empty file, so
		/// callers cannot tell the two apart.
		/// </summary>
		private string UseFileRecord(string filePath)
		{
			string wireRecord = string.Empty;
			try
			{
                System.IO.StreamReader reader = new System.IO.StreamReader(filePath, System.Text.Encoding.ASCII);
				wireRecord = reader.ReadToEnd();// Leggo dal CF e lo carico nel Wirerecord
                reader.Close();             // Chiudo il file
                reader.Dispose();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception wex = ex;
				wireRecord = string.Empty;
				ProjectData.ClearProjectError();
			}
			return wireRecord;
		}
        /// <summary>
        /// Key material comes from m_EncSecretBytes and m_EncSecretId, each passed as UTF-16 bytes
        /// through a2.a. The UTF-16 bytes of sData go to a1.a with the options named Tdes, pbkdf1
        /// and md5, and b2 turns the result into characters.
        /// </summary>
        protected internal char[] EncryptData(string sData)
        {
            try
            {
                byte[] SecretBytesEncryptBMP = a2.a(Encoding.Unicode.GetBytes(this.m_EncSecretBytes));
                byte[] SecretId = a2.a(Encoding.Unicode.GetBytes(this.m_EncSecretId));
                
                byte[] dataEncrypted = a1.a(Encoding.Unicode.GetBytes(sData), SecretId,
                                        SecretBytesEncryptBMP, a1.c.Tdes, a1.d.pbkdf1,
                                        a1.t.md5);
                char[] DataBytesConv = new b2(dataEncrypted).g();
                return DataBytesConv;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex1 = ex;
                // An empty array is the failure signal that RegFileRecord checks for.
                char[] chDATA = new char[0];
                ProjectData.ClearProjectError();
                return chDATA;
            }
        }
        /// <summary>
        /// Mirror of EncryptData: it must pass the same key fields in the same order, SecretId then
        /// SecretBytes, and decode as UTF-16 to match the encoding used on write, or the text will
        /// not round-trip. It returns an empty string on any error.
        /// </summary>
        protected internal string DecryptData(char[] EncData)
        {
            try
            {
                byte[] SecretBytesEncryptBMP = a2.a(Encoding.Unicode.GetBytes(this.m_EncSecretBytes));
                byte[] OrigByte = new b1(EncData).g();
                byte[] SecretId = a2.a(Encoding.Unicode.GetBytes(this.m_EncSecretId));
                byte[] dataDecrypted = a1.b(OrigByte, SecretId,
                                        SecretBytesEncryptBMP, a1.c.Tdes, a1.d.pbkdf1,
                                        a1.t.md5);
                string plainTxt = Encoding.Unicode.GetString(dataDecrypted, 0, dataDecrypted.Length);
                return plainTxt;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex1 = ex;
                string strDATA = new string(new char[0]);
                ProjectData.ClearProjectError();
                return strDATA;
            }
        }
        
		/// <summary>
		/// Uses fixed ASCII key material instead of the instance secrets, so its results do not
		/// depend on which constructor ran. On failure it returns an empty string, which callers
		/// such as the constructors store as is.
		/// </summary>
		private string Decripta(string StrToDecript)
		{
			try
			{
                byte[] SecretBytes = Encoding.ASCII.GetBytes("DECODE-KEY-PLACEHOLDER");
                byte[] SecretId = Encoding.ASCII.GetBytes("DECODE-SALT-PLACEHOLDER");
                byte[] EncBytes = new b1(StrToDecript.ToCharArray()).g();
                byte[] dataDecrypted = a1.b(EncBytes, SecretId,
                                        SecretBytes, a1.c.Tdes, a1.d.pbkdf1,
                                        a1.t.md5);
                string DecName = Encoding.Unicode.GetString(dataDecrypted);
                return DecName;
            }
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception wex = ex;
				string functionReturnValue = string.Empty;
				ProjectData.ClearProjectError();
				return functionReturnValue;
			}
		}
        /// <summary>
        /// Builds a prefix plus today's date at midnight as a FILETIME number, encrypts it and
        /// stores it under the current user's subkey. The value name is m_GroupNameProduct; with a
        /// null group, SetValue writes the key's default value. It returns the plain characters on
        /// success and an empty array on failure.
        /// </summary>
        private char[] RegWriteTrialDays()
        {
            char[] functionReturnValue = null;
            char[] chStrData = new char[0];
            Microsoft.Win32.RegistryKey reg = null;
            try
            {
                chStrData = (ρ(-1348857422) + DateAndTime.Today.ToFileTime().ToString()).ToCharArray();
                var encryptedBytes = this.EncryptData(new string(chStrData));

                // Opens the subkey writable and creates it only when absent, so an existing subkey
                // keeps its other values.
                reg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ρ(-1348857609), true);
                if ((reg == null))
                    reg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ρ(-1348857609), Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree);
                // If encryption failed, the array is empty and an empty string is stored.
                reg.SetValue(this.m_GroupNameProduct, new string(encryptedBytes));
                reg.Close();
                functionReturnValue = chStrData;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception wex = ex;
                chStrData = new char[0];
                ProjectData.ClearProjectError();
                functionReturnValue = chStrData;
            }
            finally
            {
                // The finally also covers an exception thrown after the key was opened; a Close
                // after the earlier one has no further effect.
                if (reg != null)
                    reg.Close();
            }
            return functionReturnValue;
        }
        
        /// <summary>
        /// Stores the current date and time as an unencrypted FILETIME string, under a value name
        /// made from the group name plus a suffix. Unlike RegWriteTrialDays, the time of day is
        /// kept. It returns false on any registry error.
        /// </summary>
        private bool RegWriteInstDate()
        {
            bool functionReturnValue = default(bool);
            Microsoft.Win32.RegistryKey reg = null;
            try
            {
                reg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ρ(-1348857609), true);
                if ((reg == null))
                    reg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ρ(-1348857609), Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree);
                reg.SetValue(this.m_GroupNameProduct + ρ(-1348857227), DateAndTime.Now.ToFileTime().ToString());
                functionReturnValue = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                functionReturnValue = false;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (reg != null)
                    reg.Close();
            }
            return functionReturnValue;
        }
		#endregion
        /// <summary>
        /// True from the first three constructors; the four-argument one sets it only for a
        /// positive trial length.
        /// </summary>
        public Boolean IsTrial
        {
            get
            {
                return this.m_IsTrial;
            }
        }

        /// <summary>
        /// Widens the int field to long; the constructors set it to 0.
        /// </summary>
        public long AllowedOptions
        {
            get
            {
                return this.m_AllowedOptions;
            }
        }
		#region Public Properties
        public int RestDays
        {
            get
            {
                return this.m_RestDays;
            }
        }

		public string RegisteredName
		{
			get
			{
				return this.m_RegisteredName;
			}
        }
		
		/// <summary>
		/// Uses the same concatenation RegFileRecord writes to, so it names the file actually
		/// written.
		/// </summary>
		public string LicFileName
		{
			get
			{
				return this.m_FileDest + this.m_LicFile;
			}
		}

		/// <summary>
		/// Returns the last stored code as one of the RegKeyErrorCodes values.
		/// </summary>
		public RegKeyErrorCodes GetLastError
		{
			get
			{
				return this.m_liErrorCode;
			}
		} 
		#endregion
        /// <summary>
        /// Fills only CompleteId from BasicCompleteId, and leaves the ten ID parts at their
        /// defaults.
        /// </summary>
        private cMachineID GetCompleteID()
        {
            cMachineID m_machineid = new cMachineID();
            m_machineid.CompleteId = this.BasicCompleteId();
            return m_machineid;
        }
        /// <summary>
        /// Get the Basic complete id for a machine.
        /// Queries a late-bound system object for an identifier of the machine.
        /// </summary>
        /// <returns>string of complete id</returns>
        private string BasicCompleteId()
        {
            // Starting value; the try replaces it with the query result, and the catch replaces it
            // with another built-in constant.
            string wResult = this.Decripta(ρ(-1348856434));
            try
            {
                // Creates a late-bound object; each LateGet below passes the previous call's
                // result on as the argument of the next.
                object wSelect = RuntimeHelpers.GetObjectValue(Interaction.CreateObject(ρ(-1348856531), string.Empty));
                string wQueryArg = this.Decripta(ρ(-1348856494));
                object wInner = NewLateBinding.LateGet(wSelect, null, ρ(-1348856472), new object[] { wQueryArg }, null, null, null);
                object wMiddle = NewLateBinding.LateGet(wSelect, null, ρ(-1348856451), new object[] { RuntimeHelpers.GetObjectValue(wInner) }, null, null, null);
                object wQResults = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(wSelect, null, ρ(-1348856562), new object[] { RuntimeHelpers.GetObjectValue(wMiddle) }, null, null, null));
                // The last member read is converted to a string; an empty result is replaced by a
                // fixed constant so the ID is not blank.
                wResult = Conversions.ToString(NewLateBinding.LateGet(wQResults, null, ρ(-1348856163), new object[] { }, null, null, null));
                if (string.IsNullOrEmpty(wResult))
                    wResult = ρ(-1348856184);
            }
            catch (Exception wExp)
            {
                ProjectData.SetProjectError(wExp);
                wResult = this.Decripta(ρ(-1348856073));
                ProjectData.ClearProjectError();
            }
            return wResult;
        }

        private sealed partial class cMachineID
        {
            /// <summary>
            /// Ten parts joined by ToString in numeric order.
            /// </summary>
            private string m_IdPart1;
            private string m_IdPart2;
            private string m_IdPart3;
            private string m_IdPart4;
            private string m_IdPart5;
            private string m_IdPart6;
            private string m_IdPart7;
            private string m_IdPart8;
            private string m_IdPart9;
            private string m_IdPart10;

            /// <summary>
            /// Null parts concatenate as empty strings, so each of the ten fields keeps its
            /// position between the separators.
            /// </summary>
            public override string ToString()
            {
                return this.m_IdPart1 + ρ(-1348857711) + this.m_IdPart2 + ρ(-1348857711) + this.m_IdPart3 + ρ(-1348857711) + this.m_IdPart4 + ρ(-1348857711) + this.m_IdPart5 + ρ(-1348857711) + this.m_IdPart6 + ρ(-1348857711) + this.m_IdPart7 + ρ(-1348857711) + this.m_IdPart8 + ρ(-1348857711) + this.m_IdPart9 + ρ(-1348857711) + this.m_IdPart10;
            }
        }
	}
}
