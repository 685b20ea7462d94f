' Holds the shared interface captions such as button, menu and column labels. Each public field is
' filled once, when the module is first used, by passing German, Italian and English wording, in
' that order, to cc.To.Language. The stored string stays the same afterwards unless some code
' assigns the field, because these are writable fields and not constants. Being a module inside
' namespace My, its members are reached as My.Texts.Cancel, My.Texts.Save and so on, or by name
' alone where the module is in scope.
Namespace My
    Public Module Texts

        ''' <summary>
        ''' The argument order is German, Italian, English for every entry, and a new caption has to
        ''' keep that order. TextValues uses the same call for its default caption.
        ''' </summary>
        Public Cancel As String = cc.To.Language("Abbrechen", "Annulla", "Cancel")
        Public Close As String = cc.To.Language("Schließen", "Chiudi", "Close")
        ''' <summary>
        ''' Square brackets let keywords such as Select, New, Error, Date and Type serve as field
        ''' names. After a dot, callers can write My.Texts.Select without the brackets.
        ''' </summary>
        Public [Select] As String = cc.To.Language("Auswählen", "Seleziona", "Select")
        Public Save As String = cc.To.Language("Speichern", "Salvare", "Save")
        Public SaveAs As String = cc.To.Language("Speichern als..", "Salva con nome..", "Save as..")
        Public SaveAndExit As String = cc.To.Language("Speichern und schließen", "Salva e chiudi", "Save and exit")
        Public Execute As String = cc.To.Language("Ausführen", "Esequi", "Execute")
        Public ExecuteTask As String = cc.To.Language("Arbeit ausführen", "Svolgere il lavoro", "Perform the work")
        ''' <summary>
        ''' OK has identical wording in all three slots but still goes through the call, so this
        ''' field is built the same way as every other.
        ''' </summary>
        Public OK As String = cc.To.Language("OK", "OK", "OK")
        Public Print As String = cc.To.Language("Drucken", "Stampare", "Print")
        Public Preview As String = cc.To.Language("Vorschau", "Anteprima", "Preview")
        Public Export As String = cc.To.Language("Exportieren", "Esportare", "Export")
        Public [New] As String = cc.To.Language("Neu", "Nuovo", "New")
        Public Properties As String = cc.To.Language("Eigenschaften", "Proprietà", "Properties")
        Public Remove As String = cc.To.Language("Entfernen", "Rimuovere", "Remove")
        Public Delete As String = cc.To.Language("Löschen", "Cancella", "Delete")
        Public Search As String = cc.To.Language("Suchen", "Cerca", "Search")
        Public Find As String = cc.To.Language("Finde", "Trova", "Find")
        Public Refresh As String = cc.To.Language("Aktualisieren", "Aggiorna", "Refresh")
        Public RefreshList As String = cc.To.Language("Neu einlesen", "Aggiorna lista", "Refresh the list")
        Public [Error] As String = cc.To.Language("Fehler", "Errore", "Error")
        Public Name As String = cc.To.Language("Name", "Nome", "Name")
        Public Description As String = cc.To.Language("Beschreibung", "Descrizione", "Description")
        Public Note As String = cc.To.Language("Notiz", "Nota", "Note")
        ''' <summary>
        ''' Remarks and Comment share the German wording, so in German the two captions look the
        ''' same. Only the Italian and English texts tell them apart.
        ''' </summary>
        Public Remarks As String = cc.To.Language("Bemerkung", "Annotazione", "Remarks")
        Public Comment As String = cc.To.Language("Bemerkung", "Commento", "Comment")
        Public Image As String = cc.To.Language("Bild", "Immagine", "Image")
        Public Text As String = cc.To.Language("Text", "Testo", "Text")
        Public Code As String = cc.To.Language("Kodex", "Codice", "Code")
        Public [Date] As String = cc.To.Language("Datum", "Data", "Date")
        Public Time As String = cc.To.Language("Uhrzeit", "Ora", "Time")
        Public Address As String = cc.To.Language("Adresse", "Indirizzo", "Address")
        Public Copy As String = cc.To.Language("Kopieren", "Copia", "Copy")
        Public Paste As String = cc.To.Language("Einfügen", "Incolla", "Paste")
        Public [Type] As String = cc.To.Language("Typ", "Tipo", "Type")
        Public Add As String = cc.To.Language("Hinzufügen", "Aggiungere", "Add")
        Public Edit As String = cc.To.Language("Bearbeiten", "Elabora", "Edit")
        Public Open As String = cc.To.Language("Öffnen", "Apri", "Open")
        ''' <summary>
        ''' Days holds a short unit label rather than a heading: lowercase in English and
        ''' abbreviated in Italian. That suits it to follow a number.
        ''' </summary>
        Public Days As String = cc.To.Language("Tage", "gg.", "days")
        Public ColSettings As String = cc.To.Language("Spalten einstellen..", "Impostazione colonne..", "Column settings..")
        Public InsertRow As String = cc.To.Language("Zeile einfügen", "Inserisci riga", "Insert row")
        Public RemoveRow As String = cc.To.Language("Zeile löschen", "Cancella riga", "Delete row")
        Public Amount As String = cc.To.Language("Betrag", "Importo", "Amount")
        Public Language As String = cc.To.Language("Sprache", "Lingua", "Language")
        Public Quantity As String = cc.To.Language("Menge", "Quantità", "Quantity")
        Public Year As String = cc.To.Language("Jahr", "Anno", "Year")
        Public Row As String = cc.To.Language("Zeile", "Riga", "Row")
        Public Column As String = cc.To.Language("Spalte", "Colonna", "Column")
    End Module
End Namespace
