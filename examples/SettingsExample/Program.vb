' Prints the settings that LinqSettingsProvider reads from the Netrudder database; given a year,
' saves it as the Year setting.
Module Program

    Sub Main(ByVal args As String())
        Console.WriteLine("Copyright: " & Settings.Copyright)
        Console.WriteLine("Active: " & Settings.Active)
        Console.WriteLine("Lattitude: " & Settings.Lattitude)
        Console.WriteLine("Longitude: " & Settings.Longitude)
        Console.WriteLine("Year: " & Settings.Year)

        If args.Length > 0 Then
            Settings.Year = CInt(args(0))
            Settings.Save()
            Console.WriteLine("Saved Year: " & Settings.Year)
        End If
    End Sub

End Module
