' Keeps the license state of one text-control context: a code identifying this installation, an
' activation date and the time of the last successful server check, each cached in a field and
' mirrored to LayoutMaster values so it survives restarts. CheckBaseLic and CheckBase authenticate
' with the web client, load a box for that code into a lazily built AIBaseLic or AIBase object,
' and, when that object allows activation, send an Activate box and record the check time.
' SendClose and SendMAPayment post further boxes, and FromBag/ToBag carry the code through a Bag.
' A small EventArgs class carrying a template ends the file.
Imports cc.NorlaRix.Data

Namespace AI

    Public Class AILicense

        Private Context As cc.NorlaRix.Control.AITextControlContext
        Private mBaseLic As AIBaseLic
        Private mBase As AIBase
        Private mBaseCode As String
        Private mActivationDate As Date 'Speicherung zwischen Neustart des TX
        Friend PaymentDate As Date
        Friend UserChangeTime As Date
        Public BaseUserName As String
        Private mBaseCheckTime As Date

        Public Sub New(Context As cc.NorlaRix.Control.AITextControlContext)
            Me.Context = Context
        End Sub

        ''' <summary>
        ''' Returns True only when authentication succeeds, the license object is enabled and can
        ''' activate a user, and the Activate box is accepted; every other path, including an
        ''' exception, leaves the VB default False. IsLoaded is set even when the server returned no
        ''' box, so the object keeps its earlier or default values.
        ''' </summary>
        Public Function CheckBaseLic() As Boolean
            Try
                Dim StartTime As Date = Now
                If My.AIMaster.AIWebClient.WebClient.Authenticate() Then
                    'Lizenzbaustein
                    Dim LicBox As Data.DataBox = My.AIMaster.AIWebClient.GetBaseBox("Lic", BaseCode)
                    If LicBox IsNot Nothing Then
                        BaseLic.FromBox(LicBox)
                    End If
                    BaseLic.IsLoaded = True
                    If IsBaseLicEnabled Then
                        Dim aj As Boolean = SendActivate()
                        If aj Then
                            CheckBaseLic = True
                            If CheckBaseLic Then
                                BaseCheckTime = Now
                            End If
                        Else

                        End If
                    End If
                End If
            Catch ex As Exception
                cc.Do.Msg(cc.To.Language("Die Anmeldung am Server hat Fehler gegeben", "La registrazione al server ha dato errori", "The login to the server has encountered errors"), ex)
            End Try
            ' Runs after every attempt, successful or not, so listeners are notified even when the
            ' check failed or threw.
            Context.DoAfterBaseCheck(New EventArgs)
        End Function

        Public ReadOnly Property IsBaseLicEnabled As Boolean
            Get
                Return BaseLic.IsEnabled AndAlso BaseLic.CanActivateUser
            End Get
        End Property

        ''' <summary>
        ''' Built on first access with the BaseCode current at that moment; a later change of
        ''' BaseCode does not rebuild it.
        ''' </summary>
        Public ReadOnly Property BaseLic As AIBaseLic
            Get
                If mBaseLic Is Nothing Then
                    mBaseLic = New AIBaseLic(Context, BaseCode)
                End If
                Return mBaseLic
            End Get
        End Property


        'neue Baseklasse
        Public Function CheckBase() As Boolean
            Try
                Dim StartTime As Date = Now
                If My.AIMaster.AIWebClient.WebClient.Authenticate() Then
                    'Baustein
                    Dim BaseBox As Data.DataBox = My.AIMaster.AIWebClient.GetBaseBox("Base", BaseCode)
                    If BaseBox IsNot Nothing Then
                        Base.FromBox(BaseBox)
                    End If
                    Base.IsLoaded = True
                    ' From here on BaseLic returns this same Base object instead of building its
                    ' own, so both properties share the state just loaded.
                    mBaseLic = Base
                    If IsBaseEnabled AndAlso Base.CanActivateUser Then
                        Dim aj As Boolean = SendActivate()
                        If aj Then
                            CheckBase = True
                            If CheckBase Then
                                BaseCheckTime = Now
                            End If
                        Else

                        End If
                    End If
                End If
            Catch ex As Exception
                cc.Do.Msg(cc.To.Language("Die Anmeldung am Server hat Fehler gegeben", "La registrazione al server ha dato errori", "The login to the server has encountered errors"), ex)
            End Try
            Context.DoAfterBaseCheck(New EventArgs)
        End Function

        Public ReadOnly Property IsBaseEnabled As Boolean
            Get
                Return Base.IsEnabled AndAlso Base.CanActivateUser
            End Get
        End Property

        Public ReadOnly Property Base As AIBase
            Get
                If mBase Is Nothing Then
                    mBase = New AIBase(Context, BaseCode)
                End If
                Return mBase
            End Get
        End Property


        ''' <summary>
        ''' Packs the code as a crypted value, the application's user name and the current time into
        ''' an Activate box, and returns whatever SendBox reports. In the developer environment the
        ''' box is also saved under a folder named after the action before it is disposed.
        ''' </summary>
        Public Function SendActivate() As Boolean
            cc.Do.CursorWait("Cl")
            Dim Box As New DataBox("Activate")
            Box.CryptedValue("Seal", "ALicCode") = BaseCode
            Box.TextValue("UserName") = Application.UserName
            Box.DateValue("Time") = Now
            SendActivate = My.AIMaster.AIWebClient.SendBox("Activate", BaseCode, Box)
            cc.Do.CursorReset("Cl")
            If Application.IsDeveloperEnvironment Then
                Box.FileName = "I:\CC\NorlaRix\WinService\NorlaRix.Scheduler\Dokumente\AIMaster\Activate\" & My.AIMaster.AIWebClient.GetUserFileName(BaseCode)
                Box.File.Dir.Create()
                Box.SaveToFile()
            End If
            Box.Dispose()
        End Function

        ''' <summary>
        ''' Mirrors SendActivate under the Close action name, so the server receives the same seal,
        ''' user and time fields.
        ''' </summary>
        Public Function SendClose() As Boolean
            cc.Do.CursorWait("Cl")
            Dim Box As New DataBox("Close")
            Box.CryptedValue("Seal", "ALicCode") = BaseCode
            Box.TextValue("UserName") = Application.UserName
            Box.DateValue("Time") = Now
            SendClose = My.AIMaster.AIWebClient.SendBox("Close", BaseCode, Box)
            cc.Do.CursorReset("Cl")
            If Application.IsDeveloperEnvironment Then
                Box.FileName = "I:\CC\NorlaRix\WinService\NorlaRix.Scheduler\Dokumente\AIMaster\Close\" & My.AIMaster.AIWebClient.GetUserFileName(BaseCode)
                Box.File.Dir.Create()
                Box.SaveToFile()
            End If
            Box.Dispose()
        End Function

        ''' <summary>
        ''' The BaseCode parameter hides the property, so the stored license code plays no part
        ''' here. Only codes starting with the three characters "1.." are handled, and the prefix is
        ''' stripped first, e.g. "1..ABC" becomes "ABC" for both the seal and the send key; any
        ''' other code sends nothing and returns False.
        ''' </summary>
        Public Function SendMAPayment(BaseCode As String, PaymentDate As Date, Amount As Decimal, IsStorno As Boolean) As Boolean
            If BaseCode.StartsWith("1..") Then
                cc.Do.CursorWait("Cl")
                BaseCode = BaseCode.Substring(3)
                Dim Box As New DataBox("Give")
                Box.CryptedValue("Seal", "ALicCode") = BaseCode
                Box.TextValue("UserName") = Application.UserName
                Box.DateValue("Time") = Now
                Box.DateValue("PDate") = PaymentDate
                Box.DecimalValue("Amount") = Amount
                Box.BooleanValue("IsStorno") = IsStorno
                SendMAPayment = My.AIMaster.AIWebClient.SendPaymentBox("Give", BaseCode, Box)
                If Application.IsDeveloperEnvironment Then
                    Box.FileName = "I:\CC\NorlaRix\WinService\NorlaRix.Scheduler\Dokumente\AIMaster\Give\" & My.AIMaster.AIWebClient.GetUserFileName(BaseCode)
                    Box.SaveToFile()
                End If
                cc.Do.CursorReset("Cl")
            End If
        End Function

        ''' <summary>
        ''' Resolves the code lazily: cached field first, then the LayoutMaster value, and only if
        ''' both are empty a new code from AIMaster, which is written back so the same code is
        ''' reused next time. VB compares Nothing as equal to String.Empty, so the unset field also
        ''' triggers the lookup.
        ''' </summary>
        Public Property BaseCode As String
            Get
                If mBaseCode = String.Empty Then
                    mBaseCode = cc.My.LayoutMaster.TextValue("AIMasterCode")
                    If mBaseCode = String.Empty Then
                        mBaseCode = My.AIMaster.GetNewLicenseCode
                        cc.My.LayoutMaster.TextValue("AIMasterCode") = mBaseCode
                    End If
                End If
                Return mBaseCode
            End Get
            Set(value As String)
                ' Writes to LayoutMaster only on a real change.
                If mBaseCode <> value Then
                    mBaseCode = value
                    cc.My.LayoutMaster.TextValue("AIMasterCode") = value
                End If
            End Set
        End Property

        Public Property ActivationDate As Date
            Get
                ' Zero ticks marks an unset date. If LayoutMaster holds none either, Now is cached
                ' but not persisted; only the setter stores a date.
                If mActivationDate.Ticks = 0 Then
                    mActivationDate = cc.My.LayoutMaster.DateValue("AIActivationDate")
                    If mActivationDate.Ticks = 0 Then
                        mActivationDate = Now
                    End If
                End If
                Return mActivationDate
            End Get
            Set(value As Date)
                mActivationDate = value
                cc.My.LayoutMaster.DateValue("AIActivationDate") = value
            End Set
        End Property

        Friend Property BaseCheckTime As Date
            Get
                ' Unlike ActivationDate there is no fallback: with nothing stored the value stays
                ' at zero ticks and the LayoutMaster lookup repeats on each read.
                If mBaseCheckTime.Ticks = 0 Then
                    mBaseCheckTime = cc.My.LayoutMaster.DateValue("AIBaseCheckTime")
                End If
                Return mBaseCheckTime
            End Get
            Set(value As Date)
                mBaseCheckTime = value
                cc.My.LayoutMaster.DateValue("AIBaseCheckTime") = value
            End Set
        End Property

        ''' <summary>
        ''' Assigns the field directly, so the code from the bag is not written to LayoutMaster; an
        ''' empty bag keeps the current code.
        ''' </summary>
        Public Sub FromBag(Bag As Data.Bag)
            If Not Bag.IsEmpty Then
                mBaseCode = Bag.TextValue("BaseCode")
            End If
        End Sub

        ''' <summary>
        ''' Reads through the property, so calling this can create and persist a new code when none
        ''' exists yet.
        ''' </summary>
        Public Function ToBag() As Data.Bag
            ToBag = New Data.Bag
            ToBag.TextValue("BaseCode") = BaseCode
        End Function

    End Class

    ''' <summary>
    ''' Carries a single template reference, fixed at construction, to event handlers.
    ''' </summary>
    Public Class AITemplateEventArgs
        Inherits EventArgs

        Public ReadOnly AITemplate As AITemplate

        Public Sub New(AITemplate As AITemplate)
            Me.AITemplate = AITemplate
        End Sub

    End Class

End Namespace
