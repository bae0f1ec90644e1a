' Stand-in for ADOX, the ActiveX Data Objects extensions for data definition (a COM library that is not
' available here), with only the members this project calls: Catalog (and CatalogClass) with Create and
' ActiveConnection. The project uses it only to create an empty Access (Jet) database file before it
' exports definitions into it. Neither the Jet OLE DB provider nor Access files exist on this machine,
' so Create reports that, as ADOX itself does where the provider is not installed, and makes no file.

Namespace ADOX

    ''' <summary>The catalog of a database. Create makes a new Jet database from a connection string.</summary>
    Public Class Catalog

        Private m_ActiveConnection As Object

        ''' <summary>The connection that Create opened; Nothing until a database was created.</summary>
        Public ReadOnly Property ActiveConnection() As Object
            Get
                Return m_ActiveConnection
            End Get
        End Property

        ''' <summary>
        ''' Creates the database named by the connection string's Data Source. It fails when the file
        ''' already exists, and here always after that check: no OLE DB provider for Access is installed.
        ''' </summary>
        Public Function Create(ByVal ConnectString As String) As Object
            Dim Builder As New System.Data.Common.DbConnectionStringBuilder
            Builder.ConnectionString = ConnectString
            Dim Provider As String = ""
            Dim DataSource As String = ""
            If Builder.ContainsKey("Provider") Then Provider = CStr(Builder("Provider"))
            If Builder.ContainsKey("Data Source") Then DataSource = CStr(Builder("Data Source"))
            If DataSource <> "" AndAlso System.IO.File.Exists(DataSource) Then
                Throw New System.Runtime.InteropServices.COMException("Database already exists: " & DataSource)
            End If
            Throw New System.Runtime.InteropServices.COMException("Provider cannot be found: the OLE DB provider " & _
                Provider & " for Access databases is not installed on this machine, so " & DataSource & " was not created.")
        End Function
    End Class

    ''' <summary>The class form of Catalog, as COM libraries offer it.</summary>
    Public Class CatalogClass
        Inherits Catalog
    End Class

End Namespace
