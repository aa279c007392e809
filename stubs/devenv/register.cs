// Stand-in for the Visual Studio installer's registry entry: writes
// HKLM\SOFTWARE\Microsoft\VisualStudio\<version>\InstallDir into Mono's registry store (the same
// store the wizard's My.Computer.Registry.LocalMachine reads), then reads it back and prints it.
// Usage: mono register.exe <InstallDir ending with "/"> <version> [<version> ...]
using System;
using Microsoft.Win32;

static class Register
{
    static int Main(string[] args)
    {
        if (args.Length < 2)
        {
            Console.Error.WriteLine("usage: register.exe <InstallDir> <version> [<version> ...]");
            return 2;
        }
        int rc = 0;
        for (int i = 1; i < args.Length; i++)
        {
            string name = @"SOFTWARE\Microsoft\VisualStudio\" + args[i];
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(name))
            {
                key.SetValue("InstallDir", args[0], RegistryValueKind.String);
            }
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(name))
            {
                object v = key == null ? null : key.GetValue("InstallDir");
                Console.WriteLine(@"HKLM\" + name + @"\InstallDir = " + (v ?? "(missing)"));
                if (!args[0].Equals(v)) rc = 1;
            }
        }
        return rc;
    }
}
