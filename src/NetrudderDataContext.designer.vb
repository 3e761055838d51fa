Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions

   
<Database(Name:="Netrudder")> _
Public Class NetrudderDataContext
	Inherits DataContext
	
	Private Shared mappingSource As MappingSource = new AttributeMappingSource()
	
	Public Sub New(ByVal connection As String)
		MyBase.New(connection, mappingSource)
	End Sub
	
	Public Sub New(ByVal connection As IDbConnection)
		MyBase.New(connection, mappingSource)
	End Sub
	
	Public Sub New(ByVal connection As String, ByVal mappingSource As MappingSource)
		MyBase.New(connection, mappingSource)
	End Sub
	
	Public Sub New(ByVal connection As IDbConnection, ByVal mappingSource As MappingSource)
		MyBase.New(connection, mappingSource)
	End Sub
	
	Public ReadOnly Property Settings() As Table(Of Setting)
		Get
			Return Me.GetTable(Of Setting)
		End Get
	End Property
End Class
