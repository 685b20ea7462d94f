Imports cc.NorlaRix.License.Server

Namespace Design
''' <summary>
''' Shows a licensing file's data (FormLicense): application, customer, seller and registration,
''' and with IsShowLicense the licence and its components. Fill sets the captions, SetData the rows.
''' </summary>
Public Class EditLicense

    Private mIsShowLicense As Boolean
    Public Property IsShowLicense() As Boolean
        Get
            Return mIsShowLicense
        End Get
        Set(ByVal value As Boolean)
            mIsShowLicense = value
        End Set
    End Property

    Public Sub Fill()
        chField.Text = [To].Language("Angabe", "Dato", "Item")
        chValue.Text = [To].Language("Wert", "Valore", "Value")
    End Sub

    Public Sub SetData(ByVal Value As LicensingFileData)
        lvData.Items.Clear()
        AddGroup([To].Language("Anwendung", "Applicazione", "Application"))
        AddRow([To].Language("Name", "Nome", "Name"), Value.Application.Name)
        AddRow([To].Language("Version", "Versione", "Version"), Value.Application.Version & "." & Value.Application.Build)
        With Value.Customer
            AddGroup([To].Language("Kunde", "Cliente", "Customer"))
            AddRow([To].Language("Name", "Nome", "Name"), Trim(.Name & " " & .Name2))
            AddRow([To].Language("Adresse", "Indirizzo", "Address"), .Address)
            AddRow([To].Language("Ort", "Località", "City"), Trim(.Zip & " " & .City))
            AddRow([To].Language("Land", "Paese", "Country"), .Country)
            AddRow([To].Language("Sprache", "Lingua", "Language"), .Language)
            AddRow([To].Language("Anwender", "Utente", "User type"), .UserType)
            AddRow([To].Language("MwSt.-Nr.", "Partita IVA", "VAT Id Number"), .VATId)
            AddRow([To].Language("Steuernummer", "Codice Fiscale", "Tax Number"), .TaxNumber)
            AddRow([To].Language("Telefon", "Telefono", "Phone"), .Telefon)
            AddRow("Email", .Email)
            AddRow([To].Language("Benutzer", "Utente", "User name"), .UserName)
        End With
        With Value.Seller
            AddGroup([To].Language("Verkäufer", "Venditore", "Seller"))
            AddRow([To].Language("Name", "Nome", "Name"), .Name)
            AddRow([To].Language("Telefon", "Telefono", "Phone"), .Telefon)
            AddRow("Email", .Email)
        End With
        With Value.Registration
            AddGroup([To].Language("Registrierung", "Registrazione", "Registration"))
            AddRow("Id", .Id)
            AddRow([To].Language("Datum", "Data", "Date"), DateText(.Date))
            AddRow([To].Language("Arbeitsplatz", "Postazione", "Workstation"), .Machine.WorkstationId)
            AddRow([To].Language("Betriebssystem", "Sistema operativo", "Operating system"), .Machine.OSVerion)
        End With
        If IsShowLicense Then
            With Value.License
                AddGroup([To].Language("Lizenz", "Licenza d'uso", "License"))
                AddRow("Id", .Id)
                AddRow([To].Language("Lizenzart", "Tipo di licenza", "License type"), .LicenseType.ToString)
                AddRow([To].Language("Anzahl Lizenzen", "Numero di licenze", "Number of licenses"), .NumberOfLicenses.ToString)
                AddRow([To].Language("Beginn", "Inizio", "Begin"), DateText(.BeginDate))
                AddRow([To].Language("Ende", "Fine", "End"), DateText(.EndDate))
                AddRow([To].Language("Erneuerung", "Rinnovo", "Renewal"), .RenewalType.ToString)
                AddRow([To].Language("Aktiv", "Attiva", "Active"), [To].Language(If(.IsActive, "Ja", "Nein"), If(.IsActive, "Sì", "No"), If(.IsActive, "Yes", "No")))
                For Each Component As LicComponentData In .Components
                    AddRow([To].Language("Komponente", "Componente", "Component"), If(Component.Name > "", Component.Name, Component.Id))
                Next
            End With
        End If
    End Sub

    Private Sub AddGroup(ByVal Text As String)
        Dim Item As ListViewItem = lvData.Items.Add(Text)
        Item.Font = New Font(lvData.Font, FontStyle.Bold)
    End Sub

    Private Sub AddRow(ByVal Field As String, ByVal Value As String)
        lvData.Items.Add("    " & Field).SubItems.Add(Value)
    End Sub

    Private Shared Function DateText(ByVal Value As Date) As String
        If Value.Equals(Date.MinValue) Then Return ""
        Return Value.ToShortDateString
    End Function

End Class
End Namespace
