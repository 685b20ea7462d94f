Option Compare Text

Namespace NorlaRix.Net

  ''' <summary>
  ''' Holds one language's subject and bodies, with placeholders in square brackets that the Replace
  ''' methods fill in.
  ''' </summary>
  Public Class MailText
    ''' <summary>
    ''' Sprache
    ''' </summary>
    Public Language As cc.World.LanguageIds
    ''' <summary>
    ''' Betreff des Mailings
    ''' </summary>
    Public Subject As String
    ''' <summary>
    ''' Text des Mailings
    ''' </summary>
    Public Body As String
    ''' <summary>
    ''' Text als RTF
    ''' </summary>
    Public BodyRtf As String
    ''' <summary>
    ''' Text als HTML
    ''' </summary>
    Public BodyHtml As String

        ''' <summary>
        ''' Ersetzt die Standard-Variablen [Name], [Year] etc. durch Werte
        ''' </summary>
        ''' <param name="Name">Der zu verwendende Name</param>
        ''' <param name="Date">Das zu verwendende Datum</param>
        ''' <param name="Number">Die zu verwendende Nummer</param>
        Public Sub ReplaceDefaultVariables(ByVal Name As String, ByVal [Date] As Date, ByVal Number As String)
            ReplaceNameVariable(Name)
            ReplaceDateVariable([Date])
            ReplaceNumberVariable(Number)
        End Sub
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Language also decides which month name ReplaceDateVariable inserts.
        ''' </summary>
        Public Sub New(ByVal Language As cc.World.LanguageIds)
            Me.Language = Language
        End Sub

        Public Sub ReplaceNameVariable(ByVal Value As String)
            ' Name
            ReplaceVariable("[Name]", Value)
            ReplaceVariable("[Nome]", Value)
            ReplaceVariable("[Name]", Value)
            ReplaceVariable("[Nome]", Value)
        End Sub

        ''' <summary>
        ''' The year is filled in first, then the short date, then the month name; the date follows
        ''' the current culture via ToShortDateString, while the month name follows Language.
        ''' </summary>
        Public Sub ReplaceDateVariable(ByVal Value As Date)
            ' Jahr
            ReplaceVariable("[Year]", Value.Year.ToString)
            ReplaceVariable("[Jahr]", Value.Year.ToString)
            ReplaceVariable("[Anno]", Value.Year.ToString)
            ReplaceVariable("[Year]", Value.Year.ToString)
            ReplaceVariable("[Jahr]", Value.Year.ToString)
            ReplaceVariable("[Anno]", Value.Year.ToString)
            ' Datum
            ReplaceVariable("[Date]", Value.ToShortDateString)
            ReplaceVariable(Subject, "[Datum]", Value.ToShortDateString)
            ReplaceVariable("[Data]", Value.ToShortDateString)
            ReplaceVariable("[Date]", Value.ToShortDateString)
            ReplaceVariable("[Datum]", Value.ToShortDateString)
            ReplaceVariable("[Data]", Value.ToShortDateString)
            ' Monat
            Dim Month As String = cc.NorlaRix.Time.Month.MonthName(Value.Month, Me.Language)
            ' Monat einfügen
            ReplaceVariable("[Month]", Month)
            ReplaceVariable("[Monat]", Month)
            ReplaceVariable("[Mese]", Month)
            ReplaceVariable("[Month]", Month)
            ReplaceVariable("[Monat]", Month)
            ReplaceVariable("[Mese]", Month)
        End Sub

        ''' <summary>
        ''' Fügt Nummer ein
        ''' </summary>
        Public Sub ReplaceNumberVariable(ByVal Value As Integer)
            ' The number is turned into text first, so 42 becomes "42", and then the string
            ' overload runs.
            ReplaceNumberVariable(Value.ToString)
        End Sub

        ''' <summary>
        ''' Fügt Nummer ein
        ''' </summary>
        Public Sub ReplaceNumberVariable(ByVal Value As String)
            ' Number einfügen
            ReplaceVariable("[Number]", Value)
            ReplaceVariable("[Nummer]", Value)
            ReplaceVariable("[Numero]", Value)
            ReplaceVariable("[Number]", Value)
            ReplaceVariable("[Nummer]", Value)
            ReplaceVariable("[Numero]", Value)
        End Sub


        ''' <summary>
        ''' Ersetzt in allen Textfeldern Subject, Body, BodyRtf, BodyHtml die Variable durch
        ''' einen Text
        ''' </summary>
        ''' <param name="Name">Der Name der Variable, wird [/] automatisch eingefügt,
        ''' kann in Zu ersetzen sein, wenn im Text bereits vorhanden</param>
        ''' <param name="Value">Der einzufügende Text</param>
        Public Sub ReplaceVariable(ByVal Name As String, ByVal Value As String)
            ' Name
            If Not Name.StartsWith("[") Then
                ' A name without a leading bracket is wrapped, so "Name" becomes "[Name]"; a name
                ' that already starts with "[" is used as given, with no closing bracket added.
                Name = "[" + Name + "]"
            End If
            Subject = ReplaceVariable(Subject, Name, Value)
            Body = ReplaceVariable(Body, Name, Value)
            BodyRtf = ReplaceVariable(BodyRtf, Name, Value)
            BodyHtml = ReplaceVariable(BodyHtml, Name, Value)
        End Sub


        ''' <summary>
        ''' Ersetzt in Text die Variable durch einen Text
        ''' </summary>
        ''' <param name="Text">Der Text, wo Ersetzungen stattfinden</param>
        ''' <param name="Name">Der Name der Variable</param>
        ''' <param name="Value">Der einzufügende Text</param>
        Public Function ReplaceVariable(ByVal Text As String, ByVal Name As String, ByVal Value As String) As String
            ' This overload touches no field; it only returns the changed text, so the caller must
            ' assign the result.
            Text = cc.NorlaRix.Text.Do.Replace(Text, Name, Value)
            Return (Text)
        End Function

        ''' <summary>
        ''' Only Subject and Body are converted; BodyRtf and BodyHtml keep their characters.
        ''' </summary>
        Public Sub ReplaceUmlaute()
            Subject = cc.NorlaRix.Text.Do.ReplaceUmlaute(Subject)
            Body = cc.NorlaRix.Text.Do.ReplaceUmlaute(Body)
        End Sub


        ''' <summary>
        ''' The copy goes through a DataBox, so it holds exactly what ToBox writes and FromBox
        ''' reads; the Language given to the constructor is then overwritten from the box.
        ''' </summary>
        Public Function Clone() As MailText
            Dim B As New cc.NorlaRix.Data.DataBox
            ToBox(B)
            Dim T As New MailText(Language)
            T.FromBox(B)
            Return (T)
        End Function

#Region " DataBox "

        Public Sub FromBox(ByVal Box As cc.NorlaRix.Data.DataBox)
            Me.Language = Box.IntegerValue("Language")
            Me.Subject = Box.TextValue("Subject")
            Me.Body = Box.TextValue("Body")
            Me.BodyRtf = Box.Box("BodyRtf").CData
            Me.BodyHtml = Box.Box("BodyHtml").CData
        End Sub

        Public Sub ToBox(ByVal Box As cc.NorlaRix.Data.DataBox)
            ' Clearing first means no key left in a reused box survives next to the new values.
            Box.Clear()
            Box.IntegerValue("Language") = Me.Language
            Box.TextValue("Subject") = Me.Subject
            Box.TextValue("Body") = Me.Body
            ' With Option Compare Text, this comparison is case-insensitive; the RTF and HTML
            ' bodies are written as CData children only when this test passes.
            If Me.BodyRtf > cc.NorlaRix.Text.String.Empty Then
                Box.Box("BodyRtf").CData = Me.BodyRtf
            End If
            If Me.BodyHtml > cc.NorlaRix.Text.String.Empty Then
                Box.Box("BodyHtml").CData = Me.BodyHtml
            End If
        End Sub

#End Region

#Region " Bag "

        Public Sub FromBag(ByVal Bag As cc.NorlaRix.Data.Bag)
            Me.Language = Bag.IntegerValue("Language")
            Me.Subject = Bag.TextValue("Subject")
            Me.Body = Bag.TextValue("Body")
            Me.BodyRtf = Bag("BodyRtf")
            Me.BodyHtml = Bag("BodyHtml")
        End Sub

        ''' <summary>
        ''' Unlike ToBox, the Bag form always stores RTF and HTML, as plain entries.
        ''' </summary>
        Public Function ToBag() As cc.NorlaRix.Data.Bag
            Dim M As New cc.NorlaRix.Data.Bag
            M.Clear()
            M.IntegerValue("Language") = Me.Language
            M.TextValue("Subject") = Me.Subject
            M.TextValue("Body") = Me.Body
            M("BodyRtf") = Me.BodyRtf
            M("BodyHtml") = Me.BodyHtml
            Return (M)
        End Function

#End Region

        ''' <summary>
        ''' Only Language, Body and Subject are copied; BodyRtf and BodyHtml keep their current
        ''' values.
        ''' </summary>
        Public Sub FromMailText(ByVal MailText As MailText)
            Me.Language = MailText.Language
            Me.Body = MailText.Body
            Me.Subject = MailText.Subject
        End Sub

    End Class

End Namespace
