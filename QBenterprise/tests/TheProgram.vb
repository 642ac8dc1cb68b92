Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the program once for all tests, started the way it starts itself (My.MyApplication), on
''' its own UI thread, and answers the dialogs it opens: message boxes are recorded and answered
''' from Answers (else OK or Yes), InputBoxes from Inputs (else cancelled), the program's own
''' modal forms through their accept button.
''' </summary>
Public Module TheProgram
    Public Window As Global.QBenterprise.AccountingLinkMain
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Inputs As New Queue(Of String)
    Public ReadOnly Answers As New Queue(Of String)
    Public OnDialog As Func(Of Form, Boolean)
    Private ReadOnly shown As New ManualResetEventSlim
    Private started As Boolean
    Private answering As Boolean

    Private Class TestStart
        Inherits Global.QBenterprise.My.MyApplication
        Public Sub New()
            ' One test process runs one program; no other instance to hand over to.
            IsSingleInstance = False
            ' Started from its own folder, a program's base directory ends with a separator; the
            ' test host's does not, and the program takes its folder from it.
            Dim setup = GetType(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(AppDomain.CurrentDomain)
            If Not AppDomain.CurrentDomain.BaseDirectory.EndsWith("/") Then DirectCast(setup, AppDomainSetup).ApplicationBase = AppDomain.CurrentDomain.BaseDirectory & "/"
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            MyBase.OnCreateMainForm()
            Window = DirectCast(MainForm, Global.QBenterprise.AccountingLinkMain)
            AddHandler Window.Shown, Sub() shown.Set()
            Dim timer As New System.Windows.Forms.Timer With {.Interval = 150}
            AddHandler timer.Tick, AddressOf Answer
            timer.Start()
        End Sub
    End Class

    ''' <summary>
    ''' Starts the program (once) and waits for its main window. The first run's setup wizard is
    ''' answered with host localhost and the talreVo stand-in's user demo.
    ''' </summary>
    Public Sub Start()
        If Window IsNot Nothing AndAlso Window.IsDisposed Then
            ' The program has ended (a self-update ends it); it starts again, past its first run.
            started = False
            shown.Reset()
        ElseIf Not started Then
            For Each reply In {"localhost", "demo", "demo123"}
                Inputs.Enqueue(reply)
            Next
        End If
        If Not started Then
            started = True
            Dim ui As New Thread(Sub() Call New TestStart().Run(New String() {}))
            ui.SetApartmentState(ApartmentState.STA)
            ui.IsBackground = True
            ui.Start()
        End If
        If Not shown.Wait(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("The main window did not open.")
    End Sub

    ''' <summary>Runs action on the program's UI thread, as a control's event would.</summary>
    Public Sub Run(action As Action)
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim
        Window.BeginInvoke(Sub()
                             Try
                                 action()
                             Catch ex As Exception
                                 failure = ex
                             Finally
                                 done.Set()
                             End Try
                         End Sub)
        If Not done.Wait(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("The program did not finish the step. Open: " & String.Join(", ", Application.OpenForms.Cast(Of Form)().Select(Function(f) f.GetType().Name & "(" & f.Text & ")")) & " Messages: " & String.Join(" | ", Messages.Skip(Math.Max(0, Messages.Count - 3))))
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
    End Sub

    Public Function Run(Of T)(f As Func(Of T)) As T
        Dim result As T
        Run(Sub() result = f())
        Return result
    End Function

    ''' <summary>The message boxes shown while action ran.</summary>
    Public Function MessagesDuring(action As Action) As String
        Dim before As Integer = Messages.Count
        Run(action)
        Return String.Join(vbLf, Messages.Skip(before))
    End Function

    ''' <summary>
    ''' Runs the main window's start-up (its Load) again, from the state a new window starts in, as
    ''' the next start of the program would.
    ''' </summary>
    Public Sub Restart()
        Window.xmlRequests.Clear()
        Window.v11TranslateCommands.Clear()
        Window.QBHostInfo = New Global.QBenterprise.QBHostInfo
        Window.isMultiHost = False
        Window.DataTab.TabPages.Insert(4, DirectCast(Window.GetType().GetField("TempTab", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Window), TabPage))
        Raise(Window, "QBMain_Load", Window, EventArgs.Empty)
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        If answering Then Return
        answering = True
        Try
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                If Not f.Visible Or Not f.Modal Then Continue For
                Dim buttons = AllControls(f).OfType(Of Button)().ToList()
                If f.GetType().Name = "MessageBoxForm" Then
                    Dim texts = f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f)))
                    Messages.Add(f.Text & ": " & String.Join(" ", texts))
                    Dim wanted As String = If(Answers.Count > 0, Answers.Dequeue(), "")
                    Dim button = If(buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = wanted), buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "OK" Or b.Text.Replace("&", "") = "Yes"))
                    If button IsNot Nothing Then button.PerformClick() Else f.Close()
                ElseIf OnDialog IsNot Nothing AndAlso OnDialog(f) Then
                ElseIf f.GetType().Namespace <> "QBenterprise" And AllControls(f).OfType(Of TextBox)().Any() And buttons.Any(Function(b) b.Text = "OK") And buttons.Any(Function(b) b.Text = "Cancel") Then
                    If Inputs.Count > 0 Then
                        AllControls(f).OfType(Of TextBox)().First().Text = Inputs.Dequeue()
                        buttons.First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                    Else
                        buttons.First(Function(b) b.Text.Replace("&", "") = "Cancel").PerformClick()
                    End If
                ElseIf f.AcceptButton IsNot Nothing Then
                    f.AcceptButton.PerformClick()
                Else
                    f.Close()
                End If
            Next
        Catch ex As Exception
            Messages.Add("Answering failed: " & ex.Message)
        Finally
            answering = False
        End Try
    End Sub

    Public Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each child In AllControls(c)
                Yield child
            Next
        Next
    End Function
End Module
