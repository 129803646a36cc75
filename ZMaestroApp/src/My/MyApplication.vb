' Handles the application's lifecycle. Startup reads command-line switches and may either run the
' activation form or relaunch itself elevated, then exit. Otherwise it starts a splash screen on
' its own thread, initializes the volume, codec, effect, library, instrument, undo and palette
' subsystems, and creates the main and updates forms on the UI thread. The splash form has its own
' message loop, so CloseSplash has to close it from that thread. Unhandled exceptions are logged
' and the user chooses whether to continue, and shutdown saves palettes and closes the undo system
' that startup opened.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Threading
Imports GalneRia.GraphiteStyle
Imports ZMaestro.Core
Imports ZMaestro.Playback
Imports System.Reflection
Imports ZMaestro.Gui
Imports ZMaestro.AudioEffects
Imports ZMaestro.PartLibraries
Imports ZMaestro.Gui.ColorChooser
Imports ZMaestro.Codecs
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports Microsoft.WindowsAPICodePack.Shell
Imports ZFFT

Namespace My
Partial Friend Class MyApplication

    ''' <summary>
    ''' Builds a chooser with fixed white, silver and gray gradients and installs its renderer as
    ''' the global ToolStripManager renderer. That setting affects every tool strip that uses the
    ''' manager's renderer, and whichever assignment to ToolStripManager.Renderer runs last is the
    ''' one that applies.
    ''' </summary>
    Private Sub LoadColorTable()
        Dim ct As ColorChooser = New ColorChooser
        With ct
            .ButtonCheckedGradientBegin = Color.White
            .ButtonCheckedGradientEnd = Color.Silver
            .ButtonCheckedGradientMiddle = Color.FromArgb(224, 224, 224)
            .ButtonCheckedHighlight = Color.Silver
            .ButtonCheckedHighlightBorder = Color.Gray
            .ButtonPressedBorder = Color.Gray
            .ButtonPressedGradientBegin = Color.Silver
            .ButtonPressedGradientEnd = Color.White
            .ButtonPressedGradientMiddle = Color.FromArgb(224, 224, 224)
            .ButtonPressedHighlight = Color.FromArgb(255, 255, 255)
            .ButtonPressedHighlightBorder = Color.White
            .ButtonSelectedBorder = Color.Gray
            .ButtonSelectedGradientBegin = Color.White
            .ButtonSelectedGradientEnd = Color.Silver
            .ButtonSelectedGradientMiddle = Color.FromArgb(224, 224, 224)
            .ButtonSelectedHighlight = Color.White
            .ButtonSelectedHighlightBorder = Color.White
            .CheckBackground = Color.White
            .CheckPressedBackground = Color.Silver
            .CheckSelectedBackground = Color.FromArgb(224, 224, 224)
            .GripDark = Color.FromArgb(64, 64, 64)
            .GripLight = Color.White
            .ImageMarginGradientBegin = Color.White
            .ImageMarginGradientEnd = Color.Silver
            .ImageMarginGradientMiddle = Color.FromArgb(224, 224, 224)
            .ImageMarginRevealedGradientBegin = Color.Red
            .ImageMarginRevealedGradientEnd = Color.Red
            .ImageMarginRevealedGradientMiddle = Color.Red
            .MenuBorder = Color.Gray
            .MenuItemBorder = Color.Gray
            .MenuItemPressedGradientBegin = Color.Silver
            .MenuItemPressedGradientEnd = Color.FromArgb(64, 64, 64)
            .MenuItemPressedGradientMiddle = Color.Gray
            .MenuItemSelected = Color.FromArgb(224, 224, 224)
            .MenuItemSelectedGradientBegin = Color.FromArgb(224, 224, 224)
            .MenuItemSelectedGradientEnd = Color.Gray
            .MenuStripGradientBegin = Color.FromArgb(224, 224, 224)
            .MenuStripGradientEnd = Color.White
            .OverflowButtonGradientBegin = Color.Silver
            .OverflowButtonGradientEnd = Color.FromArgb(64, 64, 64)
            .OverflowButtonGradientMiddle = Color.Gray
            .RaftingContainerGradientBegin = Color.FromArgb(224, 224, 224)
            .RaftingContainerGradientEnd = Color.White
            .RoundedEdges = True
            .SeparatorDark = Color.FromArgb(64, 64, 64)
            .SeparatorLight = Color.White
            .StatusStripGradientBegin = Color.White
            .StatusStripGradientEnd = Color.White
            .ToolStripBorder = Color.Gray
            .ToolStripContentPanelGradientBegin = Color.FromArgb(224, 224, 224)
            .ToolStripContentPanelGradientEnd = Color.White
            .ToolStripDropDownBackground = Color.White
            .ToolStripGradientBegin = Color.FromArgb(224, 224, 224)
            .ToolStripGradientEnd = Color.Gray
            .ToolStripGradientMiddle = Color.Silver
            .ToolStripPanelGradientBegin = Color.FromArgb(224, 224, 224)
            .ToolStripPanelGradientEnd = Color.White
        End With
        ToolStripManager.Renderer = ct.GetRenderer
    End Sub

    Private Sub MyApplication_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged

    End Sub

    ''' <summary>
    ''' Mirrors startup: palettes initialized by SpectrumPalettes.Init are written back, and the
    ''' undo system opened by InitUndo is closed.
    ''' </summary>
    Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
        SpectrumPalettes.SavePalettes()
        ZMaestro.Core.UndoRedo.Exit()
    End Sub

    ''' <summary>
    ''' Runs on the splash thread. Application.Run starts a message loop for the form on that
    ''' thread, so the thread lives until the form closes.
    ''' </summary>
    Private Sub SplashThreadProc()
        _splashForm = New SplashScreen
        _splashForm.Show()
        System.Windows.Forms.Application.Run(_splashForm)
    End Sub

    ''' <summary>
    ''' Written on the splash thread and read from others. It stays Nothing until SplashThreadProc
    ''' has run, so an early CloseSplash does nothing.
    ''' </summary>
    Private _splashForm As SplashScreen
    Public ReadOnly Property SplashThread() As Threading.Thread
        Get
            Return _splashThread
        End Get
    End Property

    Public ReadOnly Property SplashForm() As SplashScreen
        Get
            Return _splashForm
        End Get
    End Property

    Private Delegate Sub CloseSplashDelegate()
    ''' <summary>
    ''' Called from other threads. If the form's handle exists but belongs to the splash thread, the
    ''' method re-invokes itself there through Invoke, and the second pass takes the Close branch.
    ''' </summary>
    Public Sub CloseSplash()
        Try
            ' Invoke needs a window handle, so a form that is not yet shown is left alone.
            If Not _splashForm Is Nothing AndAlso _splashForm.IsHandleCreated Then
                If _splashForm.InvokeRequired Then
                    _splashForm.Invoke(New CloseSplashDelegate(AddressOf CloseSplash))
                Else
                    _splashForm.Close()
                End If
            End If
        Catch ex As ObjectDisposedException

        End Try
    End Sub

    Private _splashThread As Threading.Thread
    ''' <summary>
    ''' Ensures the jump list tasks are built once per process, even if InitJumpList is called
    ''' again.
    ''' </summary>
    Private hasInitedJumplist As Boolean = False

    Public Sub InitJumpList()
        Try
            If TaskbarManager.IsPlatformSupported And Not hasInitedJumplist Then
                Dim jmplist As JumpList = JumpList.CreateJumpList()
                jmplist.ClearAllUserTasks()

                Dim exepath As String = Assembly.GetEntryAssembly.Location

                ' Uses the same digest check that Startup uses for activation: the purchase task
                ' appears only while the check fails. Its "/task activate" arguments arrive at
                ' Startup as two entries, "/task" and "activate", which selects the elevated
                ' relaunch branch.
                If Not AssemblyDigest.DigestMatches() Then
                    Dim BuyPro As New JumpListLink(exepath, "Buy Pro")
                    BuyPro.IconReference = New IconReference(exepath, 0)
                    BuyPro.Arguments = "/task activate"
                    jmplist.AddUserTasks(BuyPro)
                End If

                ' The link target is a folder, so the shell opens it rather than running the
                ' program. The icon comes from a system resource library.
                Dim sfm As New JumpListLink(ZMaestro.SoundFonts.GetUserFolderPath, "Manage SoundFonts")
                sfm.IconReference = New IconReference("imageres.dll", 3)
                jmplist.AddUserTasks(sfm)

                ' Nothing added above reaches the taskbar until Refresh commits the task list.
                jmplist.Refresh()

                hasInitedJumplist = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        System.Threading.Thread.CurrentThread.Name = "Z-Maestro Primary UI"
        GalneRia.GraphiteStyle.GraphiteStyle.Provider = My.Settings
        FFTFactory.AllowCUDA = My.Settings.AllowCUDA

        ' "/activate" shows only the activation form and ends the process, skipping all
        ' initialization below.
        If e.CommandLine.Contains("/activate") Then
            System.Windows.Forms.Application.Run(New ActivateForm)
            Environment.Exit(0)
        ElseIf e.CommandLine.Contains("/task") Then
            ' Contains on the argument collection matches whole entries. "/task activate" gives
            ' Count 2 with an exact "activate" entry, so the program restarts itself with
            ' "/activate"; on Windows major version 6 and later it asks for elevation through the
            ' "runas" verb.
            If e.CommandLine.Count > 1 AndAlso e.CommandLine.Contains("activate") Then
                Dim Info As New ProcessStartInfo(Assembly.GetEntryAssembly.Location)
                Info.UseShellExecute = True
                Info.Arguments = "/activate"
                If Environment.OSVersion.Version.Major >= 6 Then
                    Info.Verb = "runas"
                End If
                Try
                    Process.Start(Info)
                Catch ex As Exception

                End Try
                ' The process exits whether or not the relaunch started, so this instance never
                ' opens its main window.
                Environment.Exit(0)
            End If
        End If

        ' Installed here first, so that posts to it (worker completions) run on this thread and
        ' not on the splash thread, which ends.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        ' The splash thread starts only after the synchronization context is installed, so that
        ' context stays bound to this thread.
        _splashThread = New Threading.Thread(AddressOf SplashThreadProc)
        _splashThread.Start()

        ToolStripManager.Renderer = New GraphiteRenderer

        'Load the activation state
        If AssemblyDigest.DigestMatches() Then
            CodecManager.SetActivated()
        End If

        'Initialize volume manager
        VolumeManager.Init()
        'Load the codecs
        CodecManager.Init()
        'Load the audio effects
        AudioEffectManager.Init()
        'Load all part libraries
        PartLibraries.Init()
        ZMaestro.Instruments.Init()
        ZMaestro.Core.UndoRedo.InitUndo()
        ' Applied after InitUndo, and the setting is converted to Integer with CInt.
        ZMaestro.Core.UndoRedo.MaxUndos = CInt(My.Settings.MaxUndos)
        SpectrumPalettes.Init()

        'This forces the main form and the updates form to be created on the GUI thread.
        'If they aren't, it causes problems later!
        My.Forms.MainForm.CreateControl()
        My.Forms.UpdatesForm.CreateControl()
        InitJumpList()

        ' The check starts only after UpdatesForm has been created on this thread.
        If My.Settings.AutoUpdateCheck Then
            My.Forms.UpdatesForm.StartCheck()
        End If
    End Sub

    ''' <summary>
    ''' Writes two log entries: an XML serialization of the exception, then its message and stack
    ''' trace. They sit in separate Try blocks so that a failure in one does not stop the other. The
    ''' user's answer sets ExitApplication before the base class handles the event.
    ''' </summary>
    Protected Overrides Function OnUnhandledException(ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) As Boolean
        Try
            Dim serializer As XmlSerializer = New XmlSerializer(e.Exception.GetType)
            Dim writer As StringWriter = New StringWriter
            serializer.Serialize(writer, e.Exception)

            My.Application.Log.WriteEntry(writer.GetStringBuilder.ToString)

        Catch ex As Exception

        End Try

        Try
            My.Application.Log.WriteEntry(e.Exception.Message & vbNewLine & e.Exception.StackTrace)
            My.Application.Log.TraceSource.Flush()
        Catch ex As Exception

        End Try

        If (MessageBox.Show("The following error has occurred: " & e.Exception.Message & vbNewLine & _
                            e.Exception.StackTrace & vbNewLine & " Do you want to attempt to continue using Z-Maestro?", "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) _
            = Windows.Forms.DialogResult.Yes) Then
            e.ExitApplication = False
        Else
            e.ExitApplication = True
        End If

        Return MyBase.OnUnhandledException(e)
    End Function

    Protected Overrides Function OnStartup(ByVal eventArgs As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) As Boolean
        ' The handler is added before MyBase.OnStartup raises the Startup event, so assembly loads
        ' during subsystem initialization can use it.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf AssemblyResolveFail
        ' Mono's application base does not pass exceptions of the UI thread on to
        ' OnUnhandledException, and Windows Forms then ends the program; here they reach it.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then AddHandler System.Windows.Forms.Application.ThreadException, AddressOf ThreadExceptionOnMono

        Return MyBase.OnStartup(eventArgs)
    End Function

    Private Sub ThreadExceptionOnMono(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        ' Starts with ExitApplication True, and OnUnhandledException then overwrites the flag with
        ' the user's choice.
        Dim args As New Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs(True, e.Exception)
        OnUnhandledException(args)
        If args.ExitApplication Then System.Windows.Forms.Application.Exit()
    End Sub

    ''' <summary>
    ''' Used only after normal resolution fails. It keeps the simple name before the first comma, so
    ''' "Foo, Version=..., Culture=..." becomes Foo.dll in the application folder, and the requested
    ''' version is ignored.
    ''' </summary>
    Private Function AssemblyResolveFail(ByVal sender As Object, ByVal e As System.ResolveEventArgs) As System.Reflection.Assembly
        Try
            Dim NameParts As String() = e.Name.Split(","c)
            Dim Name As String = NameParts(0)

            Dim Path As String = IO.Path.Combine(My.Application.Info.DirectoryPath, Name & ".dll")
            If IO.File.Exists(Path) Then
                Return Assembly.LoadFile(Path)
            End If
        Catch ex As Exception

        End Try

        ' Returning Nothing leaves the load failure to the runtime.
        Return Nothing
    End Function
End Class
End Namespace
