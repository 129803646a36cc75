Imports System.Reflection
Imports ZMaestroApp
Imports ZMaestro.DOM

''' <summary>
''' What the test classes share: the program's main form and its hidden members, dialogs driven
''' while they are shown, waiting on the message loop, and answering message boxes.
''' </summary>
Friend Module TestHelpers

    ''' <summary>
    ''' The program's main form, its default instance (My.Forms.MainForm), with its controls made. As
    ''' in the program, background workers report back through the message loop.
    ''' </summary>
    Function TheMainForm() As MainForm
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim mf = CType(DefaultForm("MainForm"), MainForm)
        mf.CreateControl()
        Return mf
    End Function

    ''' <summary>
    ''' The program's My.Application, with the command line given.
    ''' </summary>
    Function TheApplication(ByVal ParamArray commandLine As String()) As Object
        Dim app = GetType(MainForm).Assembly.GetType("ZMaestroApp.My.MyProject").GetProperty("Application", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing, Nothing)
        app.GetType.GetProperty("InternalCommandLine", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(app, New ObjectModel.ReadOnlyCollection(Of String)(commandLine), Nothing)
        Return app
    End Function

    ''' <summary>
    ''' The program's default instance of a form (My.Forms), which the handlers show.
    ''' </summary>
    Function DefaultForm(ByVal name As String) As Form
        Dim forms As Object = GetType(MainForm).Assembly.GetType("ZMaestroApp.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing, Nothing)
        Return CType(forms.GetType().GetProperty(name).GetValue(forms, Nothing), Form)
    End Function

    ''' <summary>
    ''' Renders the project through the General MIDI SoundFont from the play position, for the frames
    ''' given at 44.1 kHz 16-bit with the channels given; gives the interleaved bytes.
    ''' </summary>
    Function Rendered(ByVal p As Project, ByVal playPosition As Double, ByVal frames As Integer, ByVal channels As Integer) As Byte()
        Using player As New ZMaestro.Playback.ProjectPlayer
            player.DefaultSoundFont = "/usr/share/sounds/sf2/TimGM6mb.sf2"
            player.SampleRate = 44100
            player.Project = p
            player.PlayPosition = playPosition
            player.InitForRender()
            Dim format As New ZMaestro.Codecs.WaveFormat(44100, 16, channels)
            Dim buff(frames * format.nBlockAlign - 1) As Byte
            player.RenderSegment(buff, 0, buff.Length, format, Nothing)
            player.UninitForRender()
            Return buff
        End Using
    End Function

    ''' <summary>
    ''' Renders the project from the play position for the seconds given, in stereo; gives the
    ''' loudest sample.
    ''' </summary>
    Function RenderedPeak(ByVal p As Project, ByVal playPosition As Double, ByVal seconds As Double) As Integer
        Dim buff = Rendered(p, playPosition, CInt(seconds * 44100), 2)
        Dim peak = 0
        For i = 0 To buff.Length - 2 Step 2
            peak = Math.Max(peak, Math.Abs(CInt(BitConverter.ToInt16(buff, i))))
        Next
        Return peak
    End Function

    ''' <summary>
    ''' Writes 16-bit samples (interleaved) through the WAV encoder that CodecManager finds for the name.
    ''' </summary>
    Sub WriteWav(ByVal file As String, ByVal format As ZMaestro.Codecs.WaveFormat, ByVal samples As Short())
        Using w = ZMaestro.Codecs.CodecManager.EncoderFromFilename(file).GetWriter(IO.File.Create(file), format)
            Dim b(samples.Length * 2 - 1) As Byte
            Buffer.BlockCopy(samples, 0, b, 0, b.Length)
            w.Write(b)
        End Using
    End Sub

    ''' <summary>
    ''' A property of the program's object that is Private or Friend to it, such as a designer field.
    ''' </summary>
    Function Member(ByVal owner As Object, ByVal name As String) As Object
        Return owner.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(owner, Nothing)
    End Function

    ''' <summary>
    ''' Runs a Private or Protected method of the control, its form or its base classes.
    ''' </summary>
    Function Run(ByVal target As Object, ByVal method As String, ByVal ParamArray args As Object()) As Object
        Dim t As Type = target.GetType()
        Dim m As MethodInfo = Nothing
        While m Is Nothing AndAlso t IsNot Nothing
            m = t.GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly).FirstOrDefault(Function(x) x.Name = method AndAlso x.GetParameters().Length = args.Length)
            t = t.BaseType
        End While
        Return m.Invoke(target, args)
    End Function

    Function Arrangement(ByVal mf As MainForm) As TrackView
        Return CType(Member(mf, "trkView"), TrackView)
    End Function

    ''' <summary>
    ''' Shows the dialog modally; when it comes on screen, runs what the user does in it. A failed
    ''' assertion closes the dialog and is thrown from here.
    ''' </summary>
    Function ShowAndDo(ByVal dlg As Form, ByVal user As Action, Optional ByVal owner As Form = Nothing) As DialogResult
        Dim res As DialogResult
        WhileShown(dlg, user, Sub() res = dlg.ShowDialog(owner))
        Return res
    End Function

    ''' <summary>
    ''' Runs the handler; when it shows the dialog, runs what the user does in it. A failed
    ''' assertion closes the dialog and is thrown from here.
    ''' </summary>
    Sub WhileShown(ByVal dlg As Form, ByVal user As Action, ByVal handler As Action)
        Dim failure As Exception = Nothing
        Dim onShow As EventHandler = Nothing
        onShow = Sub(s, e)
                     If Not dlg.Visible Then Exit Sub
                     RemoveHandler dlg.VisibleChanged, onShow
                     dlg.BeginInvoke(New MethodInvoker(Sub()
                                                           Try
                                                               user()
                                                           Catch ex As Exception
                                                               failure = ex
                                                               dlg.Close()
                                                           End Try
                                                       End Sub))
                 End Sub
        AddHandler dlg.VisibleChanged, onShow
        Try
            handler()
        Finally
            RemoveHandler dlg.VisibleChanged, onShow
        End Try
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Lets the message loop run until the condition holds, for at most 10 seconds.
    ''' </summary>
    Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Now.AddSeconds(10)
        While Not condition() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    ''' <summary>
    ''' Runs the action, answering each message box that comes up meanwhile; gives their number.
    ''' The first boxes get the answers given, pressed as the button of that name; the rest close.
    ''' </summary>
    Function CountMessageBoxes(ByVal action As Action, ByVal ParamArray answers As String()) As Integer
        Return Answering(action, Function(n) If(n <= answers.Length, answers(n - 1), Nothing), Nothing)
    End Function

    ''' <summary>
    ''' Runs the action as the user answering what it asks meanwhile: each message box with the
    ''' button (or closing it, where it has none such), each file dialog with the file (ChooseFile).
    ''' Gives the number of message boxes.
    ''' </summary>
    Function Answering(ByVal action As Action, ByVal button As DialogResult, Optional ByVal file As String = Nothing) As Integer
        Return Answering(action, Function(n) button.ToString, file)
    End Function

    ''' <summary>
    ''' Answers message box n (from 1) with the button named answer(n), or closes it where there is
    ''' none such; a file dialog gets the file, where one is given.
    ''' </summary>
    Private Function Answering(ByVal action As Action, ByVal answer As Func(Of Integer, String), ByVal file As String) As Integer
        Dim count As Integer = 0
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If Not f.Visible Then Continue For
                                       Dim owner = f.GetType.GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic)
                                       If f.GetType.FullName.Contains("MessageBox") Then
                                           ' A box whose buttons are not made yet is answered at the next tick.
                                           If Not f.Controls.OfType(Of Button).Any() Then Exit For
                                           count += 1
                                           Dim pressed = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = answer(count))
                                           If pressed Is Nothing Then f.Close() Else pressed.PerformClick()
                                           Exit For
                                       ElseIf file IsNot Nothing AndAlso owner IsNot Nothing AndAlso TypeOf owner.GetValue(f) Is FileDialog Then
                                           ChooseFile(file)(f)
                                           Exit For
                                       End If
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return count
    End Function

    ''' <summary>
    ''' Runs the action, a handler that opens dialogs, and answers each dialog that comes on screen
    ''' meanwhile, in turn, by what the user does in it; progress is left to run, and message boxes
    ''' are answered and counted. A failed assertion closes its dialog and is thrown from here, as
    ''' is a dialog too many or one that never came. Gives the number of message boxes.
    ''' </summary>
    Function AnswerDialogs(ByVal action As Action, ByVal ParamArray users As Action(Of Form)()) As Integer
        Dim failure As Exception = Nothing
        Dim answered As New List(Of Form)
        Dim boxes As Integer = 0
        Dim due As New Dictionary(Of Form, Date)
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   ' A dialog that its answer left open fails after ten seconds.
                                   For Each late In due.Where(Function(d) d.Key.Visible AndAlso Now > d.Value).Select(Function(d) d.Key).ToList()
                                       due.Remove(late)
                                       If failure Is Nothing Then failure = New InvalidOperationException("The dialog stayed open: " & late.Text & ", " & late.DialogResult.ToString)
                                       late.Close()
                                   Next
                                   Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso (f.Modal OrElse f.GetType.FullName.Contains("MessageBox")) AndAlso Not TypeOf f Is ProgressForm AndAlso Not answered.Contains(f))
                                   If dlg Is Nothing Then Exit Sub
                                   answered.Add(dlg)
                                   Try
                                       If dlg.GetType.FullName.Contains("MessageBox") Then
                                           boxes += 1
                                           dlg.Close()
                                       ElseIf answered.Count - boxes > users.Length Then
                                           Throw New InvalidOperationException("An unexpected dialog came: " & dlg.Text)
                                       Else
                                           users(answered.Count - boxes - 1)(dlg)
                                           due(dlg) = Now.AddSeconds(10)
                                       End If
                                   Catch ex As Exception
                                       If failure Is Nothing Then failure = ex
                                       dlg.Close()
                                   End Try
                               End Sub
            t.Start()
            action()
        End Using
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        If answered.Count - boxes < users.Length Then Throw New InvalidOperationException(answered.Count - boxes & " of " & users.Length & " dialogs came")
        Return boxes
    End Function

    ''' <summary>
    ''' The answer to a file dialog (Mono's): the file name typed in and Open or Save pressed.
    ''' </summary>
    Function ChooseFile(ByVal file As String) As Action(Of Form)
        Return Sub(dlg)
                   Dim fd As Object = dlg.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dlg)
                   Dim field = Function(name As String) CType(GetType(FileDialog).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(fd), Control)
                   field("fileNameComboBox").Text = file
                   CType(field("openSaveButton"), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Paints the control once, which lays out the rectangles its mouse handling tests.
    ''' </summary>
    Sub PaintNow(ByVal c As Control, Optional ByVal method As String = "OnPaint")
        Using b As New Bitmap(Math.Max(1, c.Width), Math.Max(1, c.Height)), g As Graphics = Graphics.FromImage(b)
            Run(c, method, New PaintEventArgs(g, New Rectangle(0, 0, b.Width, b.Height)))
        End Using
    End Sub

    ''' <summary>
    ''' The middle of the part in the arrangement, in the view's coordinates.
    ''' </summary>
    Function Middle(ByVal tv As TrackView, ByVal p As Part) As Point
        Dim r As Rectangle = p.Selection.Rect
        Return New Point(r.X + r.Width \ 2 + tv.AutoScrollPosition.X, r.Y + r.Height \ 2 + tv.AutoScrollPosition.Y)
    End Function

End Module
