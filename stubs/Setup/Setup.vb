' Stand-in for the add-in's ClickOnce bootstrapper setup.exe, which can't be had here.
' It registers the Word add-in key the installer's later runs look for, and exits 0.
Imports Microsoft.Win32

Module Setup
    Function Main() As Integer
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\Word\Addins\PatStoryCW")
            key.SetValue("FriendlyName", "PatStoryCW")
            key.SetValue("Manifest", System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PatStoryCW.vsto|vstolocal"))
        End Using
        Console.WriteLine("The add-in is registered.")
        Return 0
    End Function
End Module
