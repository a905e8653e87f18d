Imports System.Collections.Concurrent
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test code on one UI thread, the thread the program's forms (My.Forms default instances)
''' live on, and pumps its messages while a test waits for the worker.
''' </summary>
Public Module Ui

    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private UiThread As Thread

    Public Sub Run(body As Action)
        If UiThread Is Nothing Then
            UiThread = New Thread(Sub()
                                      For Each a As Action In Work.GetConsumingEnumerable()
                                          a()
                                      Next
                                  End Sub) With {.IsBackground = True}
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
        End If
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            Work.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             failure = ex
                         End Try
                         done.Set()
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>The texts of the message boxes the program showed, in order; each was answered with OK.</summary>
    Public ReadOnly MessageBoxes As New List(Of String)

    ''' <summary>File names to answer the program's next file dialogs with, in order.</summary>
    Public ReadOnly FileDialogAnswers As New Queue(Of String)

    ''' <summary>
    ''' Answers every message box the program shows, on whichever thread, with OK, and every file
    ''' dialog with the next of FileDialogAnswers.
    ''' </summary>
    Private Sub AnswerDialogs()
        Const Hidden As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Do
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                If Not f.IsHandleCreated OrElse f.Tag IsNot Nothing Then Continue For
                If f.GetType().Name = "MessageBoxForm" Then
                    f.Tag = "answered"
                    SyncLock MessageBoxes
                        MessageBoxes.Add(CStr(f.GetType().GetField("msgbox_text", Hidden).GetValue(f)))
                    End SyncLock
                    f.BeginInvoke(Sub() f.DialogResult = DialogResult.OK)
                ElseIf f.GetType().Name = "DialogForm" AndAlso FileDialogAnswers.Count > 0 Then
                    f.Tag = "answered"
                    Dim dialog As Object = f.GetType().GetField("owner", Hidden).GetValue(f)
                    Dim name As ComboBox = CType(GetType(FileDialog).GetField("fileNameComboBox", Hidden).GetValue(dialog), ComboBox)
                    Dim ok As Button = CType(GetType(FileDialog).GetField("openSaveButton", Hidden).GetValue(dialog), Button)
                    Dim answer As String = FileDialogAnswers.Dequeue()
                    f.BeginInvoke(Sub()
                                      name.Text = answer
                                      ok.PerformClick()
                                  End Sub)
                End If
            Next
            Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>Pumps messages until condition holds; fails after timeoutSeconds.</summary>
    Public Sub WaitFor(condition As Func(Of Boolean), what As String, Optional timeoutSeconds As Integer = 30)
        Dim until As DateTime = Now.AddSeconds(timeoutSeconds)
        Do Until condition()
            If Now > until Then Throw New TimeoutException("Timed out waiting for " & what & "; message boxes: " & String.Join(" | ", MessageBoxes))
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>Clicks a control as a user does, also on a tab page that is not in front.</summary>
    Public Sub Click(control As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>The running main form: created by the program's own start (MyApplication) once.</summary>
    Public Function MainForm() As PM_GUI.Form1
        Static form As PM_GUI.Form1
        If form Is Nothing Then
            Dim appType As Type = GetType(PM_GUI.Form1).Assembly.GetType("PM_GUI.My.MyApplication")
            Dim app As Object = Activator.CreateInstance(appType)
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
            appType.GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
            form = DirectCast(appType.GetProperty("MainForm", flags).GetValue(app), PM_GUI.Form1)
            form.Show()
            Call New Thread(AddressOf AnswerDialogs) With {.IsBackground = True}.Start()
        End If
        Return form
    End Function

End Module
