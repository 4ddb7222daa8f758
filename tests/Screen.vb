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
