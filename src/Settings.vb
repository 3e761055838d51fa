' Maps rows of the dbo.Settings table to Setting objects for LINQ to SQL, and exposes typed
' application settings through one shared, synchronized NetrudderSettings instance. Each Setting
' setter compares the new value with its stored field. Only when they differ does it raise
' PropertyChanging before the write and PropertyChanged after it, so a DataContext watching the
' entity can record original values and mark it changed. NetrudderSettings reads values by key
' through the ApplicationSettingsBase indexer, with LinqSettingsProvider named as its provider.
' The SettingsShortcut module hands out that same shared instance.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

<Table(Name:="dbo.Settings")> _
Public Class Setting
    Implements _
        System.ComponentModel.INotifyPropertyChanging, _
        System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' One instance is shared by every Setting and every setter. Its empty property name tells
    ''' listeners only that the object is about to change, not which property.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    
    Private _Id As Integer
    
    Private _Name As String
    
    Private _Description As String
    
    Private _Value As Object
    
    Private _Enabled As Boolean
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' The identity column assigns Id on insert, and AutoSync.OnInsert copies it back into _Id
    ''' afterwards, so a new Setting holds 0 until it is submitted.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set
            ' Assigning an equal value raises no events, so change tracking is untouched.
            If ((Me._Id = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Id = value
                Me.SendPropertyChanged("Id")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Name", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)>  _
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set
            ' String.Equals treats two Nothing values as equal but Nothing and an empty string as
            ' different, so switching between those two raises both events.
            If (String.Equals(Me._Name, value) = false) Then
                Me.SendPropertyChanging
                Me._Name = value
                Me.SendPropertyChanged("Name")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Description", DbType:="VarChar(500) NOT NULL", CanBeNull:=false)>  _
    Public Property Description() As String
        Get
            Return Me._Description
        End Get
        Set
            If (String.Equals(Me._Description, value) = false) Then
                Me.SendPropertyChanging
                Me._Description = value
                Me.SendPropertyChanged("Description")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' UpdateCheck.Never leaves this sql_variant column out of the optimistic concurrency check, so
    ''' a concurrent change to Value alone causes no conflict.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Value", DbType:="Variant NOT NULL", CanBeNull:=false, UpdateCheck:=UpdateCheck.Never)>  _
    Public Property Value() As Object
        Get
            Return Me._Value
        End Get
        Set
            ' Object.Equals uses the stored object's own Equals, so a boxed Integer 5 and a boxed
            ' Long 5 count as different and trigger notification.
            If (Object.Equals(Me._Value, value) = false) Then
                Me.SendPropertyChanging
                Me._Value = value
                Me.SendPropertyChanged("Value")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Enabled", DbType:="Bit NOT NULL")>  _
    Public Property Enabled() As Boolean
        Get
            Return Me._Enabled
        End Get
        Set
            If ((Me._Enabled = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Enabled = value
                Me.SendPropertyChanged("Enabled")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            ' Each call builds new args carrying the property name, e.g. "Enabled" after the
            ' Enabled setter writes.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
End Class

    <Global.System.Configuration.SettingsProviderAttribute(GetType(LinqSettingsProvider)),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")>  _
    Public NotInheritable Class NetrudderSettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        ''' <summary>
        ''' Synchronized wraps the instance for access from several threads. Default returns this
        ''' one wrapper, created when the class is first used.
        ''' </summary>
        Private Shared defaultInstance As NetrudderSettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New NetrudderSettings()),NetrudderSettings)
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Shared ReadOnly Property [Default]() As NetrudderSettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("NetRudder")>  _
        Public ReadOnly Property Copyright() As String
            Get
                ' Each getter reads the indexer by key and casts. With no stored value, the
                ' DefaultSettingValue string is converted to the property type, e.g. "True"
                ' becomes the Boolean True for Active.
                Return CType(Me("Copyright"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public ReadOnly Property Active() As Boolean
            Get
                Return CType(Me("Active"),Boolean)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("11.624495")>  _
        Public ReadOnly Property Lattitude() As Double
            Get
                Return CType(Me("Lattitude"),Double)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("165.552378")>  _
        Public ReadOnly Property Longitude() As Double
            Get
                Return CType(Me("Longitude"),Double)
            End Get
        End Property
        
        ''' <summary>
        ''' Unlike the members above, Year has no default value attribute and has a setter that
        ''' writes through the indexer.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute()>  _
        Public Property Year() As Integer
            Get
                Return CType(Me("Year"),Integer)
            End Get
            Set
                Me("Year") = value
            End Set
        End Property
    End Class

''' <summary>
''' HideModuleName lets callers write Settings without the module prefix, and it returns the same
''' instance as NetrudderSettings.Default.
''' </summary>
<Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
Public Module SettingsShortcut
    
    Public ReadOnly Property Settings() As NetrudderSettings
        Get
            Return NetrudderSettings.Default
        End Get
    End Property
End Module
