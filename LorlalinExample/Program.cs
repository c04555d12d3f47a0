using LORLALIN;
using LORLALIN.Security.Cryptography;

namespace LorlalinExample
{
    /// <summary>
    /// A tiny console program built on LORLALIN: asks for a period and a secret, then reports.
    /// </summary>
    internal class Program : ConsoleProgram
    {
        private static void Main()
        {
            var period = new Period(AskLine("From (yyyyMM)"), AskLine("Until (yyyyMM)"));
            State("Period: {0}", period);
            var progress = new ProgressDesc(0, 3, 1, "encrypting");
            Say("Progress: {0}", progress);
            var key = Symmetric.MakeKey("workshop");
            var iv = Symmetric.MakeIV("pohskrow");
            var cipher = Symmetric.EncryptToBase64(AskLine("Secret"), key, iv);
            Succeed("Encrypted: {0}", cipher);
            Say("SHA-256: {0}", Hash.GetBase64SHA256Hash(cipher));
            if (Ask("Decrypt again? (y/n)", new[] { 'y', 'n' }) == 'y')
            {
                Succeed("Decrypted: {0}", Symmetric.DecryptStringFromBase64(cipher, key, iv));
            }
        }
    }
}
