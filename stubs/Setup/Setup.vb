' Stand-in for the installer (setup.exe) that the update package carries: it only records, in
' setup-started.txt beside itself, that the update started it.
Public Module Setup
    Public Sub Main()
        Dim cartella As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        System.IO.File.WriteAllText(System.IO.Path.Combine(cartella, "setup-started.txt"), Date.Now.ToString("o"))
    End Sub
End Module
