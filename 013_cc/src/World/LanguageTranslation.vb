' Keeps per-module translation dictionaries, each stored in an XML file named
' Dictionary_<name>.Xml in the language settings folder, and answers lookups from them.
' LanguageTranslation is the entry point: it finds the calling module's dictionary in the lazily
' loaded LanguageDictionarys list. If that dictionary has no text for the context, the lookup
' reuses text from any dictionary whose entry has the same source string, and records the request
' as a new entry. Before/After events let handlers veto or observe each add and edit before the
' file is saved. Option Compare Text makes every =, <> and > string comparison below
' case-insensitive, and a Nothing string compares equal to String.Empty.
Option Compare Text

Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Text

Namespace World

Public Class LanguageTranslation

   Private mDictionarys As LanguageDictionarys

   Private StackInd As Int32 = 4
   Private S As Diagnostics.StackFrame

   ''' <summary>
   ''' The dictionary is chosen by the calling module's file name. The context is always empty here,
   ''' so the lookup skips the direct context match and goes straight to the shared source-text
   ''' search.
   ''' </summary>
   Public Function GetTranslation(ByVal Language As LanguageIds, ByVal DE As String, ByVal IT As String, ByVal EN As String) As String
      Return GetTranslation(GetModuleName, GetCallerName, Language, DE, IT, EN)
   End Function

   Public Function GetTranslation(ByVal ModuleName As String, ByVal Context As String, ByVal Language As LanguageIds, ByVal DE As String, ByVal IT As String, ByVal EN As String) As String
      ' Without a settings folder the result is Nothing, which equals String.Empty here, so the
      ' caller's own text for the language is returned.
      Dim Result As String = If(Current.LanguageSettingsDir Is Nothing, Nothing, Dictionarys.GetTranslation(ModuleName, Context, Language, DE, IT, EN))
      If Result = String.Empty Then
         Select Case Language
            Case LanguageIds.German : Result = DE
            Case LanguageIds.Italian : Result = IT
            Case Else : Result = EN
         End Select
      End If
      Return Result
   End Function

   ''' <summary>
   ''' IsAssumed is cleared only for a real, non-empty change. A non-empty text is then copied into
   ''' every dictionary's empty entries that share this entry's source text in the application
   ''' language.
   ''' </summary>
   Public Sub SetTranslation(ByVal Entry As LanguageDictionaryEntry, ByVal NewText As String)
      If Entry.Text <> NewText AndAlso NewText > String.Empty Then Entry.IsAssumed = False
      Entry.Text = NewText
      Me.SaveTranslation(Entry)

      If NewText > String.Empty Then
         For Each D In Dictionarys
            D.SetTranslation(Entry.OfText, NewText)
         Next
      End If

   End Sub

   ''' <summary>
   ''' A cancelled Before event skips both the file save and the After event. The whole dictionary
   ''' file is rewritten, not just this entry.
   ''' </summary>
   Public Sub SaveTranslation(ByVal Entry As LanguageDictionaryEntry)
      Dim e As New LanguageDictionaryEntryBeforeEventArgs(Entry)
      DoBeforeEditDictionaryEntry(e)
      If Not e.Cancel Then
         Entry.Parent.ParentLanguageDictionary.Save()
         DoAfterEditDictionaryEntry(e)
      End If
   End Sub

   ''' <summary>
   ''' Drops the loaded dictionaries without disposing their files. Quit below disposes them. The
   ''' next Dictionarys read reloads from disk in either case.
   ''' </summary>
   Public Sub Clear()
      If mDictionarys IsNot Nothing Then
         mDictionarys.Clear()
         mDictionarys = Nothing
      End If
   End Sub

   Public Sub Quit()
      If mDictionarys IsNot Nothing Then
         mDictionarys.Quit()
         mDictionarys = Nothing
      End If
   End Sub

   ''' <summary>
   ''' Loaded on first use, so setting the language folder before the first translation decides
   ''' which files are read.
   ''' </summary>
   Public ReadOnly Property Dictionarys As LanguageDictionarys
      Get
         If mDictionarys Is Nothing Then
            mDictionarys = New LanguageDictionarys
            mDictionarys.Load()
         End If
         Return mDictionarys
      End Get
   End Property

   ''' <summary>
   ''' Starts at frame StackInd of a fresh stack trace and steps toward lower frame indexes while
   ''' the frame's module is mscorlib or the DotNetBar2 library, so framework and UI-library frames
   ''' are not taken as the caller. Any exception falls back to frame 0.
   ''' </summary>
   Private Function GetModuleName() As String
      Dim Ind As Integer
      Try
         S = New Diagnostics.StackTrace().GetFrame(StackInd)
         Dim b As Boolean
         Do
            b = False
            Select Case S.GetMethod.Module.Name
               Case "mscorlib.dll", "DevComponents.DotNetBar2.dll"
                  b = True
                  If Ind = 0 Then Ind = StackInd
                  Ind -= 1
            End Select
            If b Then
               If Ind < 0 Then Exit Do
               S = New Diagnostics.StackTrace().GetFrame(Ind)
            End If
         Loop While b
      Catch ex As Exception
         S = New Diagnostics.StackTrace().GetFrame(0)
      End Try
      Select Case S.GetMethod.Module.Name
         Case "mscorlib.dll"
         Case "DevComponents.DotNetBar2.dll"
      End Select
      Return S.GetMethod.Module.Name
   End Function

   Private Function GetCallerName() As String
      Return String.Empty
   End Function

   ''' <summary>
   ''' Item creates the dictionary when the name is new, so this also adds an empty dictionary to
   ''' the list.
   ''' </summary>
   Public Sub AddDictionaryName(ByVal ModuleName As String, ByVal EntryName As String)
      Dictionarys.Item(ModuleName).EntryName = EntryName
   End Sub

   Public Sub AddDictionaryNames(ByVal ModuleNames As StringCollection, ByVal EntryName As String)
      For Each ModuleName As String In ModuleNames
         Dictionarys.Item(ModuleName).EntryName = EntryName
      Next
   End Sub

   Public Sub DoBeforeAddDictionaryEntry(ByVal e As LanguageDictionaryEntryBeforeEventArgs)
      RaiseEvent BeforeAddDictionaryEntry(Me, e)
   End Sub

   Public Sub DoAfterAddDictionaryEntry(ByVal e As LanguageDictionaryEntryEventArgs)
      RaiseEvent AfterAddDictionaryEntry(Me, e)
   End Sub

   Public Sub DoBeforeEditDictionaryEntry(ByVal e As LanguageDictionaryEntryBeforeEventArgs)
      RaiseEvent BeforeEditDictionaryEntry(Me, e)
   End Sub

   Public Sub DoAfterEditDictionaryEntry(ByVal e As LanguageDictionaryEntryEventArgs)
      RaiseEvent AfterEditDictionaryEntry(Me, e)
   End Sub

   Public Event BeforeAddDictionaryEntry(ByVal sender As Object, ByVal e As LanguageDictionaryEntryBeforeEventArgs)
   Public Event AfterAddDictionaryEntry(ByVal sender As Object, ByVal e As LanguageDictionaryEntryEventArgs)
   Public Event BeforeEditDictionaryEntry(ByVal sender As Object, ByVal e As LanguageDictionaryEntryBeforeEventArgs)
   Public Event AfterEditDictionaryEntry(ByVal sender As Object, ByVal e As LanguageDictionaryEntryEventArgs)

End Class

''' <summary>
''' Every dictionary found in the language settings folder, plus any created on demand by name.
''' </summary>
Public Class LanguageDictionarys
   Inherits List(Of LanguageDictionary)

   Friend Sub Load()
      If Current.LanguageSettingsDir IsNot Nothing Then
         For Each F In Current.LanguageSettingsDir.Files("Dictionary_*.Xml")
            ' Drops the first 11 characters, the length of the "Dictionary_" prefix, to get the
            ' dictionary name.
            Dim D = New LanguageDictionary(F.ShortName.Substring(11))
            Me.Add(D)
         Next
      End If
   End Sub

   ''' <summary>
   ''' Finds a dictionary by name, ignoring case. An unknown non-empty name creates and adds a new
   ''' one, and an empty name gives Nothing.
   ''' </summary>
   Default Public Overloads ReadOnly Property Item(ByVal Name As String) As LanguageDictionary
      Get
         For Each D In Me
            If D.Name.Equals(Name, StringComparison.CurrentCultureIgnoreCase) Then
               Return D
            End If
         Next
         If Name <> String.Empty Then
            Item = New LanguageDictionary(Name)
            Me.Add(Item)
         Else
            Item = Nothing
         End If
      End Get
   End Property

   ''' <summary>
   ''' Order: a direct context match in the module's dictionary wins. Otherwise the first
   ''' dictionary, in list order, whose entry has the same source text in the requested language and
   ''' non-empty text wins. An entry is registered unless an identical one already exists, so
   ''' repeated misses do not grow the file. The result is that borrowed text or empty.
   ''' </summary>
   Public Function GetTranslation(ByVal ModuleName As String, ByVal Context As String, ByVal Language As LanguageIds, ByVal DE As String, ByVal IT As String, ByVal EN As String) As String
      Dim D = Item(ModuleName)
      GetTranslation = D.GetTranslation(Context)
      If GetTranslation = String.Empty Then
         For Each O In Me
            GetTranslation = O.GetAssumedTranslation(Language, DE, IT, EN)
            If GetTranslation <> String.Empty Then Exit For
         Next
         If Not D.Contains(Context, DE, IT, EN, GetTranslation) Then
            D.Register(Context, DE, IT, EN, GetTranslation)
         End If
      End If
   End Function

   ''' <summary>
   ''' Each dictionary disposes its file before the list is emptied.
   ''' </summary>
   Public Sub Quit()
      For Each D In Me
         D.Quit()
      Next
      Clear()
   End Sub

End Class

''' <summary>
''' One module's entries, with its XML file and data box opened only when first needed.
''' </summary>
Public Class LanguageDictionary

   Public ReadOnly Name As String
   Public EntryName As String

   Public Sub New(ByVal Name As String)
      Me.Name = Name
      EntryName = Name
   End Sub

   Private mFile As cc.NorlaRix.Data.File
   Public ReadOnly Property File As cc.NorlaRix.Data.File
      Get
         If mFile Is Nothing Then
            mFile = Current.LanguageSettingsDir.File("Dictionary_" & Name & ".Xml")
         End If
         Return mFile
      End Get
   End Property

   Private mBox As cc.NorlaRix.Data.DataBox
   Public ReadOnly Property Box As cc.NorlaRix.Data.DataBox
      Get
         If mBox Is Nothing Then
            mBox = File.NewBox("Entrys")
         End If
         Return mBox
      End Get
   End Property

   ''' <summary>
   ''' Returns the Text of the first entry whose context matches, even if that Text is empty. An
   ''' empty context always gives Nothing.
   ''' </summary>
   Public Function GetTranslation(ByVal Context As String) As String
      If Context > String.Empty Then
         For Each E In Entrys
            If E.Context = Context Then Return E.Text
         Next
      End If
      Return Nothing
   End Function

   ''' <summary>
   ''' Picks the caller's source text for the requested language, e.g. Italian takes IT. The first
   ''' entry with that same source text supplies its Text, which may itself be empty.
   ''' </summary>
   Public Function GetAssumedTranslation(ByVal Language As LanguageIds, ByVal DE As String, ByVal IT As String, ByVal EN As String) As String
      Dim Text As String
      Select Case Language
         Case LanguageIds.German : Text = DE
         Case LanguageIds.Italian : Text = IT
         Case Else : Text = EN
      End Select
      For Each E In Entrys
         If E.HasText(Language, Text) Then Return E.Text
      Next
      Return String.Empty
   End Function

   ''' <summary>
   ''' True only when all five values match. Without a match the function ends and returns the
   ''' default False.
   ''' </summary>
   Public Function Contains(ByVal Context As String, ByVal DE As String, ByVal IT As String, ByVal EN As String, ByVal Text As String) As Boolean
      For Each E In Entrys
         If E.Context = Context AndAlso E.DE = DE AndAlso E.IT = IT AndAlso E.EN = EN AndAlso E.Text = Text Then Return True
      Next
   End Function

   ''' <summary>
   ''' A non-empty Text can only come from another dictionary at this point, so the entry is marked
   ''' as assumed. The Before args object is passed on to the After event too, as it derives from
   ''' the plain entry args.
   ''' </summary>
   Public Sub Register(ByVal Context As String, ByVal DE As String, ByVal IT As String, ByVal EN As String, ByVal Text As String)
      Dim E As New LanguageDictionaryEntry(Entrys)
      With E
         .Context = Context
         .DE = DE
         .IT = IT
         .EN = EN
         .IsAssumed = Text > String.Empty
         .Text = Text
      End With
      Dim Ev As New LanguageDictionaryEntryBeforeEventArgs(E)
      Current.Translation.DoBeforeAddDictionaryEntry(Ev)
      If Not Ev.Cancel Then
         Entrys.Add(E)
         Save()
         Current.Translation.DoAfterAddDictionaryEntry(Ev)
      End If
   End Sub

   ''' <summary>
   ''' Fills only entries still without text, marks them assumed, and saves once at the end if any
   ''' edit was not cancelled.
   ''' </summary>
   Public Sub SetTranslation(ByVal OfText As String, ByVal ToText As String)
      Dim B As Boolean
      With Current.Translation
         For Each D In Entrys
            If D.Text = String.Empty AndAlso D.OfText = OfText Then
               D.IsAssumed = True
               D.Text = ToText
               Dim e As New LanguageDictionaryEntryBeforeEventArgs(D)
               .DoBeforeEditDictionaryEntry(e)
               If Not e.Cancel Then
                  .DoAfterEditDictionaryEntry(e)
                  B = True
               End If
            End If
         Next
      End With
      If B Then Save()
   End Sub

   Private mEntrys As LanguageDictionaryEntrys
   ''' <summary>
   ''' Read from the "Items" child box the first time it is used.
   ''' </summary>
   Public ReadOnly Property Entrys() As LanguageDictionaryEntrys
      Get
         If mEntrys Is Nothing Then
            mEntrys = New LanguageDictionaryEntrys(Me)
            mEntrys.FromBox(Box.Box("Items"))
         End If
         Return mEntrys
      End Get
   End Property

   ''' <summary>
   ''' Returns whatever SaveToFile reports.
   ''' </summary>
   Public Function Save() As Boolean
      Entrys.ToBox(Box.Box("Items"))
      Return Box.SaveToFile()
   End Function

   ''' <summary>
   ''' The box is disposed only inside the file check, so a box is released only when the file was
   ''' opened.
   ''' </summary>
   Public Sub Quit()
      Entrys.Clear()
      If mFile IsNot Nothing Then
         mFile.Dispose()
         mFile = Nothing
         If mBox IsNot Nothing Then
            mBox.Dispose()
            mBox = Nothing
         End If
      End If
   End Sub

End Class

''' <summary>
''' One translation request: the source text in three languages, the translated Text, and whether
''' that Text was borrowed (IsAssumed).
''' </summary>
Public Class LanguageDictionaryEntry
   Public ReadOnly Parent As LanguageDictionaryEntrys
   Public Context As String
   Public DE, IT, EN, Text, State As String
   Public IsAssumed As Boolean

   Public Sub New(ByVal Parent As LanguageDictionaryEntrys)
      Me.Parent = Parent
   End Sub

   ''' <summary>
   ''' Compares case-insensitively against the source text for the given language. Any language
   ''' other than German or Italian uses EN.
   ''' </summary>
   Public Function HasText(ByVal Language As LanguageIds, ByVal Text As String) As Boolean
      Select Case Language
         Case LanguageIds.German : Return Text = DE
         Case LanguageIds.Italian : Return Text = IT
         Case Else : Return Text = EN
      End Select
   End Function

   ''' <summary>
   ''' Follows the application's current language, not the language of any request, so
   ''' SetTranslation's matching changes with it.
   ''' </summary>
   Public ReadOnly Property OfText As String
      Get
         Select Case NorlaRix.Application.LanguageId
            Case LanguageIds.German : Return DE
            Case LanguageIds.Italian : Return IT
            Case Else : Return EN
         End Select
      End Get
   End Property

   ''' <summary>
   ''' Key names here must match those written by ToBox, or values are lost on the next load.
   ''' </summary>
   Public Sub FromBox(ByVal Box As NorlaRix.Data.DataBox)
      Context = Box.TextValue("Context")
      DE = Box.TextValue("DE")
      IT = Box.TextValue("IT")
      EN = Box.TextValue("EN")
      IsAssumed = Box.BooleanValue("Assumed")
      Text = Box.TextValue("Text")
      State = Box.TextValue("State")
   End Sub

   Public Sub ToBox(ByVal Box As NorlaRix.Data.DataBox)
      Box.TextValue("Context") = Context
      Box.TextValue("DE") = DE
      Box.TextValue("IT") = IT
      Box.TextValue("EN") = EN
      Box.BooleanValue("Assumed") = IsAssumed
      Box.TextValue("State") = State
      Box.TextValue("Text") = Text
   End Sub

End Class

Public Class LanguageDictionaryEntrys
   Inherits List(Of LanguageDictionaryEntry)

   Public ReadOnly ParentLanguageDictionary As LanguageDictionary

   Public Sub New(ByVal ParentLanguageDictionary As LanguageDictionary)
      Me.ParentLanguageDictionary = ParentLanguageDictionary
   End Sub

   Public Sub FromBox(ByVal Box As NorlaRix.Data.DataBox)
      For Each B As NorlaRix.Data.DataBox In Box.Boxes
         Dim E As New LanguageDictionaryEntry(Me)
         E.FromBox(B)
         Me.Add(E)
      Next
   End Sub

   ''' <summary>
   ''' Child boxes are named Item0, Item1 and so on, in list order.
   ''' </summary>
   Public Sub ToBox(ByVal Box As NorlaRix.Data.DataBox)
      Dim Ind As Integer
      For Each e In Me
         e.ToBox(Box.Box("Item" & Ind))
         Ind += 1
      Next
   End Sub

End Class

''' <summary>
''' Passes straight through to the shared Current settings, so a handler setting a value changes it
''' for the whole application.
''' </summary>
Public Class LanguageDictionaryEventArgs
   Inherits EventArgs

   Public Property IsUseOwnDictionary As Boolean
      Get
         Return Current.IsUseOwnDictionary
      End Get
      Set(ByVal value As Boolean)
         Current.IsUseOwnDictionary = value
      End Set
   End Property

   Public ReadOnly Property Translation As LanguageTranslation
      Get
         Return Current.Translation
      End Get
   End Property

   Public Property LanguageSettingsDir() As NorlaRix.Data.Dir
      Get
         Return Current.LanguageSettingsDir
      End Get
      Set(value As NorlaRix.Data.Dir)
         Current.LanguageSettingsDir = value
      End Set
   End Property

End Class

Public Class LanguageDictionaryBeforeEventArgs
   Inherits LanguageDictionaryEventArgs
   ''' <summary>
   ''' Set by a handler to stop the pending action.
   ''' </summary>
   Public Cancel As Boolean
End Class

Public Class LanguageDictionaryEntryEventArgs
   Inherits EventArgs

   Public ReadOnly DictionaryEntry As LanguageDictionaryEntry

   Public Sub New(ByVal DictionaryEntry As LanguageDictionaryEntry)
      Me.DictionaryEntry = DictionaryEntry
   End Sub

End Class

Public Class LanguageDictionaryEntryBeforeEventArgs
   Inherits LanguageDictionaryEntryEventArgs
   ''' <summary>
   ''' Set by a Before handler to stop the add or save, and with it the matching After event.
   ''' </summary>
   Public Cancel As Boolean

   Public Sub New(ByVal DictionaryEntry As LanguageDictionaryEntry)
      MyBase.New(DictionaryEntry)
   End Sub

End Class

End Namespace
