' Holds SQL Server login settings, moves them to and from a DataBox or a Bag under fixed keys, and
' checks them by opening a real connection. The user name and password go through CryptedValue
' while the other three fields go through TextValue, so each key must be read back with the same
' accessor that wrote it. TestConnection() without arguments delegates to the overload taking a
' database name, which reports failure as the caught exception.
Option Compare Text

Imports cc.NorlaRix.Data

Namespace NorlaRix.DB
Public Class SqlSettings
	Public ServerName As String
	Public UserName As String
	Public Password As String

	Public DbNamePrefix As String
	Public DatabaseName As String

	Sub FromBox(ByVal Box As DataBox)
		With Box
			ServerName = .TextValue("ServerName")
			UserName = .CryptedValue("UserName")
			Password = .CryptedValue("Password")
			DbNamePrefix = .TextValue("DbNamePrefix")
			DatabaseName = .TextValue("DatabaseName")
		End With
	End Sub

	Sub ToBox(ByVal Box As DataBox)
		With Box
			.TextValue("ServerName") = ServerName
			.CryptedValue("UserName") = UserName
			.CryptedValue("Password") = Password
			.TextValue("DbNamePrefix") = DbNamePrefix
			.TextValue("DatabaseName") = DatabaseName
		End With
	End Sub

	Public Sub FromBag(ByVal Bag As Bag)
		With Bag
			ServerName = .TextValue("ServerName")
			UserName = .CryptedValue("UserName")
			Password = .CryptedValue("Password")
			DbNamePrefix = .TextValue("DbNamePrefix")
			DatabaseName = .TextValue("DatabaseName")
		End With
	End Sub

	Public Function ToBag() As Bag
		ToBag = New Bag
		With ToBag
			.TextValue("ServerName") = ServerName
			.CryptedValue("UserName") = UserName
			.CryptedValue("Password") = Password
			.TextValue("DbNamePrefix") = DbNamePrefix
			.TextValue("DatabaseName") = DatabaseName
		End With
	End Function

	Public Function TestConnection() As Boolean
		' An empty or Nothing name does not compare greater than "", so the function then returns
		' the default False without trying to connect.
		If DatabaseName > "" Then
			TestConnection = TestConnection(DatabaseName) Is Nothing
		End If
	End Function

	''' <summary>
	''' The password is not checked, so an empty password still counts as filled.
	''' </summary>
	Public ReadOnly Property IsFilled As Boolean
		Get
			Return ServerName > "" AndAlso UserName > "" _
		AndAlso DatabaseName > ""
		End Get
	End Property

	''' <summary>
	''' Fields that are Nothing are passed to the builder as empty strings, and any failure while
	''' opening comes back as the exception instead of being thrown; Nothing means the open and
	''' close both succeeded.
	''' </summary>
	Public Function TestConnection(ByVal DatabaseName As String) As System.Exception
		Dim Builder As New System.Data.SqlClient.SqlConnectionStringBuilder()
		Builder.DataSource = If(ServerName, String.Empty)
		Builder.InitialCatalog = If(DatabaseName, String.Empty)
		Builder.UserID = If(UserName, String.Empty)
		Builder.Password = If(Password, String.Empty)
		Dim ConnectionString = Builder.ConnectionString

		Dim Connection As New System.Data.SqlClient.SqlConnection()
		Connection.ConnectionString = ConnectionString
		Try
			Connection.Open()
			Connection.Close()
			Return Nothing
		Catch ex As System.Exception
			Return ex
		End Try
	End Function
End Class
End Namespace
