/*
 * Runs cReg's trial and key checks against the real registry and files under local application
 * data. A fresh group name per test keeps install dates and licence files apart. Rho calls cReg's
 * private ρ so the tests build the same names, and Dispose clears whatever each test left.
 */
using System;
using System.IO;
using System.Reflection;
using EncryptData;
using Microsoft.Win32;
using Xunit;

/// <summary>
/// The trial and the key check of cReg, as RTQuotesXLManager and RegistrationForm use it. Each test
/// has its own product group name, so its registry value and files are its own; they are removed
/// afterwards.
/// </summary>
public class LicenceTests : IDisposable
{
    private const string Secret = "<REGISTRATION_SECRET>";
    /// <summary>
    /// xUnit creates a new instance for each test, so each test gets its own group.
    /// </summary>
    private readonly string group = "Test" + Guid.NewGuid().ToString("N");

    /// <summary>cReg's own stand-in texts: the registry key, the install-date suffix, the path joiner.</summary>
    private static string Rho(int n)
    {
        return (string)typeof(cReg).GetMethod("ρ", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { n });
    }

    /// <summary>
    /// Passing false to DeleteValue means a missing value does not throw, and both the folder and
    /// the file beside it are removed.
    /// </summary>
    public void Dispose()
    {
        using (RegistryKey key = Registry.CurrentUser.OpenSubKey(Rho(-1348857609), true))
            key?.DeleteValue(group + Rho(-1348857227), false);
        string folder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + Rho(-1348856387) + group;
        if (Directory.Exists(folder))
            Directory.Delete(folder, true);
        File.Delete(folder + Rho(-1348856387));
    }

    [Fact]
    public void FirstRunIsATenDayTrialThatANewCRegKeeps()
    {
        cReg first = new cReg(group, Secret);
        Assert.True(first.IsTrial);
        // The first run records the current time as the install date, so zero days have passed.
        // The second cReg reads that same registry value.
        Assert.Equal(10, first.RestDays);
        Assert.Equal(10, new cReg(group, Secret).RestDays);
    }

    [Fact]
    public void TrialInstalledElevenDaysAgoHasExpired()
    {
        new cReg(group, Secret);
        using (RegistryKey key = Registry.CurrentUser.OpenSubKey(Rho(-1348857609), true))
            key.SetValue(group + Rho(-1348857227), DateTime.Now.AddDays(-11).ToFileTime().ToString());

        cReg later = new cReg(group, Secret);
        Assert.True(later.IsTrial);
        Assert.True(later.RestDays <= 0);
        Assert.Equal(cReg.RegKeyErrorCodes.TrialExpired, later.GetLastError);
    }

    [Fact]
    public void MadeUpKeyIsRefusedAndTheTrialStays()
    {
        cReg reg = new cReg(group, Secret) { GroupProduct = 4160 };
        // Twenty hex characters match the key's length but not its HMAC, so UpdateDB never runs
        // and no licence file appears.
        Assert.False(reg.Register("0123456789ABCDEF0123", "user@mail.example", "A User", string.Empty));
        Assert.Equal(cReg.RegKeyErrorCodes.wrongkey, reg.GetLastError);
        Assert.False(File.Exists(reg.LicFileName));
        cReg again = new cReg(group, Secret) { GroupProduct = 4160 };
        Assert.True(again.IsTrial);
        Assert.False(again.IsRegistered);
    }

    [Fact]
    public void LicenceFileWhoseKeyDoesNotHoldLeavesTheTrial()
    {
        string sep = Rho(-1348857652);
        // The eight fields follow the order GetRegModel reads: e-mail, key, days, options, then
        // the name last. Only the key fails to hold.
        new cReg(group, Secret).UpdateDB(string.Join(sep, "user@mail.example", "0123456789ABCDEF0123", "10", "4160", "", "0", "0", "A User"));

        cReg reg = new cReg(group, Secret) { GroupProduct = 4160 };
        Assert.Equal(cReg.RegKeyErrorCodes.LicFileError, reg.GetLastError);
        Assert.True(reg.IsTrial);
        Assert.False(reg.IsRegistered);
    }
}
