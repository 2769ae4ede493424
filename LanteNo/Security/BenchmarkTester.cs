/*
 * Times AES encrypt/decrypt round trips of a fixed string through four AesManager variants and
 * logs each elapsed time. The variants are RijndaelManaged, AesManaged, AesCryptoServiceProvider
 * and Aes.Create. Each Test method runs nbCycles round trips inside one Stopwatch span. The Once
 * variants differ only in building a single algorithm instance before the loop instead of one per
 * cycle. RunAll drives the tests in three passes: keys left null, one shared key and IV, then the
 * single-instance variants. The algorithm instances here only supply a key and IV, while the
 * cipher work itself happens inside AesManager.
 */
using System;
using System.Diagnostics;
using System.Security.Cryptography;
using LanteNoDll;

namespace LanteNo.Security
{
    /// <summary>
    /// Holds no state; every test method is static and only RunAll needs an instance.
    /// </summary>
    public class BenchmarkTester
    {

        /// <summary>
        /// Key and IV are local copies of the caller's references, so filling them on the first
        /// cycle makes every later cycle in this call reuse that same pair, while the caller's
        /// variables stay unchanged.
        /// </summary>
        public static void TestRijndaelManaged(int nbCycles = 1000, byte[] Key = null, byte[] IV = null)
        {
            // The stopwatch starts before the try block, so the logged time includes instance
            // construction and also covers a run cut short by an exception.
            Stopwatch sw = new Stopwatch();
            sw.Start();
            try
            {
                string original = "Here is some data to encrypt!";

                // With nbCycles of zero or less the loop body never runs, no instance is built and
                // the logged time is near zero.
                for (int i = 0; i < nbCycles; i++)
                {
                    // A new instance is created and disposed on every cycle, so this measurement
                    // includes that setup cost, unlike TestRijndaelManagedOnce.
                    using (var aesAlg = new RijndaelManaged())
                    {
                        // Only the first cycle of a call with a null Key takes this branch;
                        // GenerateKey fills the instance's Key, which is then kept for all later
                        // cycles.
                        if (Key == null)
                        {
                            aesAlg.GenerateKey();
                            Key = aesAlg.Key;
                        }
                        if (IV == null)
                        {
                            aesAlg.GenerateIV();
                            IV = aesAlg.IV;
                        }

                        // The round trip goes through AesManager with Key and IV alone; aesAlg
                        // only supplied them.
                        byte[] encrypted = AesManager.EncryptStringToBytes_RijndaelManaged(original, Key, IV);
                        string roundtrip = AesManager.DecryptStringFromBytes_RijndaelManaged(encrypted, Key, IV);
                    }
                }
            }
            catch (Exception e)
            {
                // An exception ends the remaining cycles; it is logged and execution falls through
                // to stop the stopwatch, so a timing line is still written for the partial run.
                LanteNoLogger.MyLogger.Error(e);
            }
            sw.Stop();
            // PadRight(35) aligns the elapsed column across tests: "TestRijndaelManaged: " is 21
            // characters, so 14 spaces follow it before the TimeSpan.
            LanteNoLogger.MyLogger.Info("TestRijndaelManaged: ".PadRight(35, ' ') + sw.Elapsed);
        }

        public static void TestAesManaged(int nbCycles = 1000, byte[] Key = null, byte[] IV = null)
        {
            Stopwatch sw = new Stopwatch();
            sw.Start();
            try
            {
                string original = "Here is some data to encrypt!";

                for (int i = 0; i < nbCycles; i++)
                {
                    using (AesManaged aesAlg = new AesManaged())
                    {
                        if (Key == null)
                        {
                            // Reads the instance's own Key property without calling GenerateKey;
                            // on later cycles Key is already set and each new instance's key is
                            // ignored.
                            Key = aesAlg.Key;
                        }
                        if (IV == null)
                        {
                            IV = aesAlg.IV;
                        }

                        // The AesManaged overloads are called with Key only, unlike the other
                        // three variants, which also receive IV.
                        byte[] encrypted = AesManager.EncryptStringToBytes_AesManaged(original, Key);
                        string roundtrip = AesManager.DecryptStringFromBytes_AesManaged(encrypted, Key);
                    }
                }
            }
            catch (Exception e)
            {
                LanteNoLogger.MyLogger.Error(e);
            }
            sw.Stop();
            LanteNoLogger.MyLogger.Info("TestAesManaged:".PadRight(35, ' ') + sw.Elapsed);
        }

        public static void TestAesCryptoServiceProvider(int nbCycles = 1000, byte[] Key = null, byte[] IV = null)
        {
            Stopwatch sw = new Stopwatch();
            sw.Start();
            try
            {
                string original = "Here is some data to encrypt!";

                for (int i = 0; i < nbCycles; i++)
                {
                    using (var aesAlg = new AesCryptoServiceProvider())
                    {
                        if (Key == null)
                        {
                            Key = aesAlg.Key;
                        }
                        if (IV == null)
                        {
                            IV = aesAlg.IV;
                        }
                        byte[] encrypted = AesManager.EncryptStringToBytes_AesCryptoServiceProvider(original, Key, IV);
                        string roundtrip = AesManager.DecryptStringFromBytes_AesCryptoServiceProvider(encrypted, Key, IV);
                    }
                }
            }
            catch (Exception e)
            {
                LanteNoLogger.MyLogger.Error(e);
            }
            sw.Stop();
            LanteNoLogger.MyLogger.Info("TestAesCryptoServiceProvider: ".PadRight(35, ' ') + sw.Elapsed);
        }

        public static void TestAes(int nbCycles = 1000, byte[] Key = null, byte[] IV = null)
        {
            Stopwatch sw = new Stopwatch();
            sw.Start();
            try
            {
                string original = "Here is some data to encrypt!";

                for(int i = 0; i < nbCycles; i++)
                {
                    // Aes.Create() returns the platform's default Aes implementation, so which
                    // class supplies the key depends on the runtime.
                    using(Aes aesAlg = Aes.Create())
                    {
                        if(Key == null)
                        {
                            Key = aesAlg.Key;
                        }
                        if(IV == null)
                        {
                            IV = aesAlg.IV;
                        }
                        byte[] encrypted = AesManager.EncryptStringToBytes_Aes(original, Key, IV);
                        string roundtrip = AesManager.DecryptStringFromBytes_Aes(encrypted, Key, IV);
                    }
                }
            }
            catch(Exception e)
            {
                LanteNoLogger.MyLogger.Error(e);
            }
            sw.Stop();
            LanteNoLogger.MyLogger.Info("TestAes: ".PadRight(35, ' ') + sw.Elapsed);
        }


        /// <summary>
        /// Runs three passes with the same cycle count. In the first, each test gets null Key and
        /// IV and so creates its own pair; in the second and third, all tests share one key and IV
        /// from AesManager.GenerateKey, so the per-cycle and single-instance timings are
        /// comparable.
        /// </summary>
        public void RunAll(int cycles = 1000)
        {
            LanteNoLogger.MyLogger.Info(" TEST PERFORMANCE AES (auto generated key) : ");
            TestAesCryptoServiceProvider(cycles, null, null);
            TestRijndaelManaged(cycles, null, null);
            TestAesManaged(cycles, null, null);
            TestAes(cycles, null, null);

            LanteNoLogger.MyLogger.Info(" END");

            byte[] tmpIV;
            // GenerateKey returns the key and hands back the matching IV through the out
            // parameter; both are reused unchanged by the eight calls that follow.
            byte[] key = AesManager.GenerateKey(out tmpIV);
            LanteNoLogger.MyLogger.Info(" TEST PERFORMANCE AES : ");
            TestAesCryptoServiceProvider(cycles,key, tmpIV);
            TestRijndaelManaged(cycles, key, tmpIV);
            TestAesManaged(cycles, key, tmpIV);
            TestAes(cycles, key, tmpIV);

            LanteNoLogger.MyLogger.Info(" END");

            // This pass differs from the previous one only in creating one algorithm instance per
            // test instead of one per cycle.
            LanteNoLogger.MyLogger.Info(" TEST PERFORMANCE AES (mono instance) : ");
            TestAesCryptoServiceProviderOnce(cycles, key, tmpIV);
            TestRijndaelManagedOnce(cycles, key, tmpIV);
            TestAesManagedOnce(cycles, key, tmpIV);
            TestAesOnce(cycles, key, tmpIV);
            LanteNoLogger.MyLogger.Info(" END");
            
        }

        public static void TestRijndaelManagedOnce(int nbCycles = 1000, byte[] Key = null, byte[] IV = null)
        {
            Stopwatch sw = new Stopwatch();
            sw.Start();
            try
            {
                string original = "Here is some data to encrypt!";

                // A single instance is built before the loop and disposed after it, so
                // construction is timed once rather than nbCycles times; even with nbCycles of
                // zero this instance is still created.
                using (var aesAlg = new RijndaelManaged())
                {
                    if (Key == null)
                    {
                        aesAlg.GenerateKey();
                        Key = aesAlg.Key;
                    }
                    if (IV == null)
                    {
                        aesAlg.GenerateIV();
                        IV = aesAlg.IV;
                    }
                    // Key and IV are fixed before the loop starts, so every cycle uses the same
                    // pair.
                    for (int i = 0; i < nbCycles; i++)
                    {
                        byte[] encrypted = AesManager.EncryptStringToBytes_RijndaelManaged(original, Key, IV);
                        string roundtrip = AesManager.DecryptStringFromBytes_RijndaelManaged(encrypted, Key, IV);
                    }
                }
            }
            catch (Exception e)
            {
                LanteNoLogger.MyLogger.Error(e);
            }
            sw.Stop();
            LanteNoLogger.MyLogger.Info("TestRijndaelManagedOnce: ".PadRight(35, ' ') + sw.Elapsed);
        }

        public static void TestAesManagedOnce(int nbCycles = 1000, byte[] Key = null, byte[] IV = null)
        {
            Stopwatch sw = new Stopwatch();
            sw.Start();
            try
            {
                string original = "Here is some data to encrypt!";

                using (AesManaged aesAlg = new AesManaged())
                {
                    if (Key == null)
                    {
                        Key = aesAlg.Key;
                    }
                    if (IV == null)
                    {
                        IV = aesAlg.IV;
                    }

                    for (int i = 0; i < nbCycles; i++)
                    {
                        byte[] encrypted = AesManager.EncryptStringToBytes_AesManaged(original, Key);
                        string roundtrip = AesManager.DecryptStringFromBytes_AesManaged(encrypted, Key);
                    }
                }
            }
            catch (Exception e)
            {
                LanteNoLogger.MyLogger.Error(e);
            }
            sw.Stop();
            LanteNoLogger.MyLogger.Info("TestAesManagedOnce:".PadRight(35, ' ') + sw.Elapsed);
        }

        public static void TestAesCryptoServiceProviderOnce(int nbCycles = 1000, byte[] Key = null, byte[] IV = null)
        {
            Stopwatch sw = new Stopwatch();
            sw.Start();
            try
            {
                string original = "Here is some data to encrypt!";

                using (var aesAlg = new AesCryptoServiceProvider())
                {
                    if (Key == null)
                    {
                        Key = aesAlg.Key;
                    }
                    if (IV == null)
                    {
                        IV = aesAlg.IV;
                    }

                    for (int i = 0; i < nbCycles; i++)
                    {
                        byte[] encrypted = AesManager.EncryptStringToBytes_AesCryptoServiceProvider(original, Key, IV);
                        string roundtrip = AesManager.DecryptStringFromBytes_AesCryptoServiceProvider(encrypted, Key, IV);
                    }
                }
            }
            catch (Exception e)
            {
                LanteNoLogger.MyLogger.Error(e);
            }
            sw.Stop();
            // "TestAesCryptoServiceProviderOnce: " is 34 characters, so padding to 35 adds a
            // single space.
            LanteNoLogger.MyLogger.Info("TestAesCryptoServiceProviderOnce: ".PadRight(35, ' ') + sw.Elapsed);
        }

        public static void TestAesOnce(int nbCycles = 1000, byte[] Key = null, byte[] IV = null)
        {
            Stopwatch sw = new Stopwatch();
            sw.Start();
            try
            {
                string original = "Here is some data to encrypt!";

                using (Aes aesAlg = Aes.Create())
                {
                    if (Key == null)
                    {
                        Key = aesAlg.Key;
                    }
                    if (IV == null)
                    {
                        IV = aesAlg.IV;
                    }
                    for (int i = 0; i < nbCycles; i++)
                    {
                        byte[] encrypted = AesManager.EncryptStringToBytes_Aes(original, Key, IV);
                        string roundtrip = AesManager.DecryptStringFromBytes_Aes(encrypted, Key, IV);
                    }
                }
            }
            catch (Exception e)
            {
                // As in the per-cycle tests, a failure is logged and the partial elapsed time is
                // still reported.
                LanteNoLogger.MyLogger.Error(e);
            }
            sw.Stop();
            LanteNoLogger.MyLogger.Info("TestAesOnce: ".PadRight(35, ' ') + sw.Elapsed);
        }
    }
}
