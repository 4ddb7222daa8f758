Namespace My

    ''' <summary>
    ''' The program's start: the import screen is the main form, and the program runs while any
    ''' form is open.
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SelviNo.FrmImportMaster_Ledger_Day
        End Sub

        ''' <summary>
        ''' Shows the main form and runs until no form is open. Button5 closes the import screen
        ''' before it shows "Import Data From", whose buttons show the import screen again, so the
        ''' program must outlive its main form.
        ''' </summary>
        Protected Overrides Sub OnRun()
            Me.OnCreateMainForm()
            Me.MainForm.Show()
            AddHandler Global.System.Windows.Forms.Application.Idle, AddressOf EndWhenNoFormIsOpen
            Global.System.Windows.Forms.Application.Run()
        End Sub

        Private Sub EndWhenNoFormIsOpen(ByVal sender As Object, ByVal e As EventArgs)
            If Global.System.Windows.Forms.Application.OpenForms.Count = 0 Then Global.System.Windows.Forms.Application.ExitThread()
        End Sub
    End Class
End Namespace
