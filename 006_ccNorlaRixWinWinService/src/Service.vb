Imports System.ServiceProcess
Imports System.Threading

''' <summary>
''' Hosts an IServiceClass as a Windows service, starting it on its own thread so OnStart
''' returns to the service controller at once.
''' </summary>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Service
    Inherits System.ServiceProcess.ServiceBase

#Region " Component Designer generated code "
    Sub New(ByVal ServiceClass As IServiceClass)
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mServiceClass = ServiceClass
        ' The shared copy is what Main uses, so Main gets the job from the most recently
        ' constructed Service.
        Me.ServiceClass = ServiceClass
    End Sub

    'UserService overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' The main entry point for the process
    <System.Diagnostics.DebuggerNonUserCode()> _
    <MTAThread()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ServicesToRun = New System.ServiceProcess.ServiceBase() {New Service(mServiceClass)}

        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    ' Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        components = New System.ComponentModel.Container
        Me.ServiceName = "NorlaRix.WinService"
    End Sub

#End Region


#Region "Fields"
    Private args() As String
    Private Shared mServiceClass As IServiceClass
    Private MyThread As Thread
    Private ServiceClass As IServiceClass
#End Region

#Region "Methods"
    ''' <summary>
    ''' Keeps args for the worker thread, then returns without waiting for the job to start.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        Me.args = args
        MyThread = New Thread(AddressOf Fill)
        MyThread.Start()
    End Sub

    ''' <summary>
    ''' Runs on the service controller's thread, possibly while the worker is still inside the
    ''' job's OnStart.
    ''' </summary>
    Protected Overrides Sub OnStop()
        ServiceClass.OnStop()
        ServiceClass = Nothing
    End Sub

    ''' <summary>
    ''' Worker thread body; the job's OnStart may block here for as long as it likes.
    ''' </summary>
    Private Sub Fill()

        Dim job As IServiceClass = ServiceClass
        If job IsNot Nothing Then
            job.OnStart(args)
        End If

    End Sub


#End Region

End Class
