Imports System.Configuration
Imports System.Reflection
Imports System.Data.Linq
Imports System.Linq.Expressions

<System.Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.LinkDemand, Name:="FullTrust")> _
<System.Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.InheritanceDemand, Name:="FullTrust")> _
Public Class LinqSettingsProvider
    Inherits SettingsProvider

    Private connectionString As String

    Private factory As DbProviderFactory = SqlClientFactory.Instance

    Public Sub New()

        Dim databaseFile = AppDomain.CurrentDomain.BaseDirectory & "Netrudder.mdf"

        ' The doubled quotes keep a path containing spaces as one value.
        connectionString = "Data Source=.\SQLEXPRESS;AttachDbFilename=""" & databaseFile & """;Integrated Security=True;User Instance=True"

        ' A connection string named Netrudder in the application's config file takes its place, and
        ' its providerName picks the factory that makes the connections.
        Dim configured = ConfigurationManager.ConnectionStrings("Netrudder")
        If configured IsNot Nothing Then
            connectionString = configured.ConnectionString
            factory = DbProviderFactories.GetFactory(configured.ProviderName)
        End If

    End Sub

    Public Overloads Overrides Sub Initialize(ByVal name As String, ByVal col As System.Collections.Specialized.NameValueCollection)
        ' The base is given the assembly name from ApplicationName, not the name passed in, so
        ' that argument is ignored.
        MyBase.Initialize(ApplicationName, col)
    End Sub

    Public Overloads Overrides Property ApplicationName() As String
        Get
            Return Assembly.GetExecutingAssembly().GetName().Name
        End Get

        Set(ByVal value As String)
            ' do nothing
        End Set
    End Property

    Public Overloads Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyCollection) As SettingsPropertyValueCollection

        Dim col As New SettingsPropertyValueCollection()

        Try

            Using ctx = New NetrudderDataContext(CreateConnection())

                For Each prop As SettingsProperty In collection

                    Dim val As New SettingsPropertyValue(prop)

                    ' More than one enabled row with this name throws, and the catch passes
                    ' that on to the caller.
                    Dim setting = ctx.Settings.SingleOrDefault(Function(s) s.Name = prop.Name And s.Enabled = True)

                    If setting IsNot Nothing Then
                        val.PropertyValue = setting.Value
                    End If

                    ' Assigning PropertyValue marks it dirty; clearing it keeps a plain read
                    ' from being saved back.
                    val.IsDirty = False

                    col.Add(val)

                Next

            End Using

        Catch ex As Exception
            ' database access errors go on to the caller, which is told the settings were not read
            Throw
        End Try

        Return col

    End Function

    Public Overloads Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyValueCollection)

        Try

            Using ctx = New NetrudderDataContext(CreateConnection())

                For Each prop As SettingsPropertyValue In collection
                    If prop.IsDirty Then
                        ' This ignores Enabled, and a missing or duplicate name throws, so
                        ' no change in this call is saved and the caller is told.
                        ctx.Settings.Single(Function(s) s.Name = prop.Name).Value = prop.PropertyValue
                    End If
                Next

                ctx.SubmitChanges()

            End Using

        Catch ex As Exception
            ' database access errors go on to the caller, which is told the changes were not saved
            Throw
        End Try

    End Sub

    Private Function CreateConnection() As DbConnection
        Dim connection = factory.CreateConnection()
        connection.ConnectionString = connectionString
        Return connection
    End Function

End Class
