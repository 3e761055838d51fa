' Through NetrudderSettings, LinqSettingsProvider and the SQLite stand-in, as stubs/App.config joins
' them; each test starts from a fresh database file, made from Netrudder.sql on the first open.
Public Class SettingsTests

    ''' <summary>
    ''' Deleting the file before each test makes the first Open rebuild it from Netrudder.sql,
    ''' because SqliteStandInConnection seeds only a file that does not exist yet.
    ''' </summary>
    Public Sub New()
        File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Netrudder.db"))
    End Sub

    Private Shared Function OpenContext() As NetrudderDataContext
        Dim configured = ConfigurationManager.ConnectionStrings("Netrudder")
        Dim connection = DbProviderFactories.GetFactory(configured.ProviderName).CreateConnection()
        connection.ConnectionString = configured.ConnectionString
        Return New NetrudderDataContext(connection)
    End Function

    Private Shared Sub ChangeRow(ByVal name As String, ByVal change As Action(Of Setting))
        Using ctx = OpenContext()
            ' Single throws unless exactly one row has the name, so after a row is renamed,
            ' lookups by its old name fail.
            change(ctx.Settings.Single(Function(s) s.Name = name))
            ctx.SubmitChanges()
        End Using
    End Sub

    Private Shared Function RowValue(ByVal name As String) As Object
        Using ctx = OpenContext()
            Return ctx.Settings.Single(Function(s) s.Name = name).Value
        End Using
    End Function

    <Fact>
    Public Sub ReadsTheSettingsFromTheirRows()
        ChangeRow("Copyright", Sub(row) row.Value = "Someone")

        Dim settings = New NetrudderSettings()
        Assert.Equal("Someone", settings.Copyright)
        Assert.True(settings.Active)
        Assert.Equal(11.624495, settings.Lattitude)
        Assert.Equal(165.552378, settings.Longitude)
        Assert.Equal(2008, settings.Year)
    End Sub

    <Fact>
    Public Sub SavesAChangedYearIntoItsRow()
        Dim settings = New NetrudderSettings()
        settings.Year = 2011
        settings.Save()

        Assert.Equal(2011, CInt(RowValue("Year")))
    End Sub

    <Fact>
    Public Sub DisabledOrMissingRowGivesTheDefault()
        ' A disabled row and a row renamed away from Year both make their setting fall back to its
        ' default, "NetRudder" and 0 here.
        ChangeRow("Copyright", Sub(row)
                                   row.Value = "Someone"
                                   row.Enabled = False
                               End Sub)
        ChangeRow("Year", Sub(row) row.Name = "Years")

        Dim settings = New NetrudderSettings()
        Assert.Equal("NetRudder", settings.Copyright)
        Assert.Equal(0, settings.Year)
    End Sub

    <Fact>
    Public Sub SaveWritesOnlyChangedValues()
        Dim settings = New NetrudderSettings()
        Assert.Equal("NetRudder", settings.Copyright)
        ChangeRow("Copyright", Sub(row) row.Value = "Someone")

        settings.Year = 2011
        settings.Save()

        Assert.Equal("Someone", RowValue("Copyright"))
        Assert.Equal(2011, CInt(RowValue("Year")))
    End Sub

    <Fact>
    Public Sub SavingASettingWithNoRowFailsAndChangesNoRow()
        ChangeRow("Year", Sub(row) row.Name = "Years")

        Dim settings = New NetrudderSettings()
        settings.Year = 2011
        ' With no row named Year, Save throws, and the renamed row keeps its seeded 2008.
        Assert.Throws(Of InvalidOperationException)(Sub() settings.Save())

        Assert.Equal(2008, CInt(RowValue("Years")))
    End Sub

End Class
