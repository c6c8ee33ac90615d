' Stand-in for the ECUSSIGN installer ECUSSIGNUpdateAuto.exe that the updater downloads and starts:
' it only shows that it ran, by writing its arguments to ECUSSIGNUpdateAuto.ran beside itself.
Module ECUSSIGNUpdateAuto
    Sub Main(ByVal args() As String)
        ' The updater starts it by a path with backslashes, which Mono keeps in the assembly's location.
        Dim folder As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, "/"c))
        IO.File.WriteAllText(IO.Path.Combine(folder, "ECUSSIGNUpdateAuto.ran"), String.Join(" ", args))
    End Sub
End Module
