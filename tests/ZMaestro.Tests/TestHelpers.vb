Imports System.Reflection
Imports ZMaestroApp

''' <summary>
''' What the test classes share: the program's main form and its hidden members, dialogs driven
''' while they are shown, waiting on the message loop, and answering message boxes.
''' </summary>
Friend Module TestHelpers

    ''' <summary>
    ''' The program's main form, its default instance (My.Forms.MainForm), with its controls made.
    ''' </summary>
    Function TheMainForm() As MainForm
        Dim forms As Object = GetType(MainForm).Assembly.GetType("ZMaestroApp.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing, Nothing)
        Dim mf = CType(forms.GetType().GetProperty("MainForm").GetValue(forms, Nothing), MainForm)
        mf.CreateControl()
        Return mf
    End Function

    ''' <summary>
    ''' A member of MainForm that is Private or Friend to the program.
    ''' </summary>
    Function Member(ByVal mf As MainForm, ByVal name As String) As Object
        Return GetType(MainForm).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(mf, Nothing)
    End Function

    ''' <summary>
    ''' Shows the dialog modally; each time it comes on screen, runs what the user does in it. A
    ''' failed assertion closes the dialog and is thrown from here.
    ''' </summary>
    Function ShowAndDo(ByVal dlg As Form, ByVal user As Action, Optional ByVal owner As Form = Nothing) As DialogResult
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
        Dim res = dlg.ShowDialog(owner)
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        Return res
    End Function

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
    ''' </summary>
    Function CountMessageBoxes(ByVal action As Action) As Integer
        Return Answering(action, DialogResult.None)
    End Function

    ''' <summary>
    ''' Runs the action as the user answering what it asks meanwhile: each message box with the
    ''' button (or closing it, where it has none such), each file dialog by typing the file name
    ''' and pressing Open or Save. Gives the number of message boxes.
    ''' </summary>
    Function Answering(ByVal action As Action, ByVal button As DialogResult, Optional ByVal file As String = Nothing) As Integer
        Dim count As Integer = 0
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If Not f.Visible Then Continue For
                                       ' Mono's own file dialog: the dialog behind the form, its name box and its Open/Save button.
                                       Dim owner = f.GetType.GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic)
                                       If f.GetType.FullName.Contains("MessageBox") Then
                                           count += 1
                                           Dim answer = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = button.ToString)
                                           If answer Is Nothing Then f.Close() Else answer.PerformClick()
                                           Exit For
                                       ElseIf file IsNot Nothing AndAlso owner IsNot Nothing AndAlso TypeOf owner.GetValue(f) Is FileDialog Then
                                           Dim dlg = owner.GetValue(f)
                                           CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dlg), ComboBox).Text = file
                                           GetType(FileDialog).GetMethod("OnClickOpenSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dlg, New Object() {Nothing, EventArgs.Empty})
                                           Exit For
                                       End If
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return count
    End Function

End Module
