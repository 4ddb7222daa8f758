<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers of the tests: the import screen as the program shows it, and its private members.
''' </summary>
Public Module Screen

    ''' <summary>Shows the import screen for an import type, as the start does behind the code check.</summary>
    Public Function Open(ByVal impType As String) As FrmImportMaster_Ledger_Day
        GLImpType = impType
        Dim frm As New FrmImportMaster_Ledger_Day
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>The texts of the message boxes the program showed, in order.</summary>
    Public ReadOnly Shown As New List(Of String)
    Private ReadOnly Replies As New Queue(Of String)
    Private WithEvents Clicker As New Timer With {.Interval = 100}

    ''' <summary>
    ''' Queues the answers to the program's next dialogs: a message box's button ("Yes", "No";
    ''' OK when none is queued) or, for a file dialog, the file to pick.
    ''' </summary>
    Public Sub Reply(ByVal ParamArray answers() As String)
        For Each Answer In answers
            Replies.Enqueue(Answer)
        Next
        Clicker.Start()
    End Sub

    Private Sub Clicker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clicker.Tick
        Dim HwndType = GetType(Form).Assembly.GetType("System.Windows.Forms.Hwnd")
        Dim Windows = CType(HwndType.GetField("windows", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing), IDictionary)
        For Each Hwnd In New ArrayList(Windows.Values)
            Dim Dlg = TryCast(Control.FromHandle(CType(HwndType.GetProperty("Handle").GetValue(Hwnd), IntPtr)), Form)
            If Dlg Is Nothing OrElse Not Dlg.Visible OrElse Not Dlg.GetType().FullName.StartsWith("System.Windows.Forms.") Then Continue For
            Dim Answer = If(Replies.Count > 0, Replies.Dequeue(), "OK")
            If Dlg.GetType().Name = "MessageBoxForm" Then
                Shown.Add(CStr(Dlg.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Dlg)))
            Else
                For Each Box In Dlg.Controls.OfType(Of ComboBox)().Where(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox))
                    Box.Text = Answer
                Next
                Answer = "Open"
            End If
            Dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = Answer).PerformClick()
            Exit Sub
        Next
    End Sub

    ''' <summary>A private field, control or method of the screen, by name.</summary>
    Public Function Member(ByVal frm As Object, ByVal name As String) As Object
        Dim f = frm.GetType().GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase)
        If f IsNot Nothing Then Return f.GetValue(frm)
        Return frm.GetType().GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase).GetValue(frm)
    End Function

    ''' <summary>Calls a private method of the screen.</summary>
    Public Function CallPrivate(ByVal frm As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim m = frm.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase)
        Try
            Return m.Invoke(frm, args)
        Catch ex As Reflection.TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function
End Module
