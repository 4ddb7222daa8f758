Namespace JALRIVIASer

    ''' <summary>
    ''' The arguments of JALRIVIAService's Completed events: the call's result, which raises the
    ''' call's error or cancellation when read.
    ''' </summary>
    Public Class JALRIVIACompletedEventArgs(Of T)
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the outputs of the completed call. Result reads only element 0, so when the call
        ''' succeeded this array must have at least one element.
        ''' </summary>
        Private ReadOnly results() As Object

        ''' <summary>
        ''' Being Friend, this constructor can only be called from inside the assembly. The error,
        ''' the cancelled flag and the caller's userState go to AsyncCompletedEventArgs, which
        ''' exposes them as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Handlers should check e.Error and e.Cancelled before reading this property, because
        ''' reading it after a failed or cancelled call throws instead of returning a value.
        ''' </summary>
        Public ReadOnly Property Result() As T
            Get
                ' When Error is set, this throws a TargetInvocationException that wraps it. When
                ' Cancelled is True, it throws an InvalidOperationException. Only otherwise does
                ' execution reach the cast below.
                Me.RaiseExceptionIfNecessary()
                ' The cast to T fails at run time if element 0 holds another type, so each derived
                ' class must choose the T its call really returns. A Nothing element gives
                ' Nothing, or the default of T.
                Return CType(Me.results(0), T)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each operation follows the same pattern: a handler delegate plus an arguments class that
    ''' fixes T. A new operation needs both, with the constructor forwarding its four arguments
    ''' unchanged.
    ''' </summary>
    Public Delegate Sub DownCSIFileCompletedEventHandler(ByVal sender As Object, ByVal e As DownCSIFileCompletedEventArgs)

    ''' <summary>
    ''' Result is typed as String here, so the call's first output must be a String or Nothing.
    ''' </summary>
    Public Class DownCSIFileCompletedEventArgs
        Inherits JALRIVIACompletedEventArgs(Of String)
        ''' <summary>
        ''' The base class stores results and does all the checking, so this constructor adds
        ''' nothing of its own.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Delegate Sub ChkITaxLoginCompletedEventHandler(ByVal sender As Object, ByVal e As ChkITaxLoginCompletedEventArgs)

    Public Class ChkITaxLoginCompletedEventArgs
        Inherits JALRIVIACompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Delegate Sub JALRIVIAGet26ASCompletedEventHandler(ByVal sender As Object, ByVal e As JALRIVIAGet26ASCompletedEventArgs)

    ''' <summary>
    ''' This operation, like JALRIVIAGetITRV below, returns a Byte() array rather than a String.
    ''' Handlers receive the raw bytes from Result.
    ''' </summary>
    Public Class JALRIVIAGet26ASCompletedEventArgs
        Inherits JALRIVIACompletedEventArgs(Of Byte())
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Delegate Sub JALRIVIAGetITRVCompletedEventHandler(ByVal sender As Object, ByVal e As JALRIVIAGetITRVCompletedEventArgs)

    Public Class JALRIVIAGetITRVCompletedEventArgs
        Inherits JALRIVIACompletedEventArgs(Of Byte())
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Delegate Sub JALRIVIAGetACKCompletedEventHandler(ByVal sender As Object, ByVal e As JALRIVIAGetACKCompletedEventArgs)

    Public Class JALRIVIAGetACKCompletedEventArgs
        Inherits JALRIVIACompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Delegate Sub JALRIVIAGetRefundStatusCompletedEventHandler(ByVal sender As Object, ByVal e As JALRIVIAGetRefundStatusCompletedEventArgs)

    Public Class JALRIVIAGetRefundStatusCompletedEventArgs
        Inherits JALRIVIACompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Delegate Sub JALRIVIAGetReturnsCompletedEventHandler(ByVal sender As Object, ByVal e As JALRIVIAGetReturnsCompletedEventArgs)

    Public Class JALRIVIAGetReturnsCompletedEventArgs
        Inherits JALRIVIACompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Delegate Sub JALRIVIAGetCAListCompletedEventHandler(ByVal sender As Object, ByVal e As JALRIVIAGetCAListCompletedEventArgs)

    Public Class JALRIVIAGetCAListCompletedEventArgs
        Inherits JALRIVIACompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Delegate Sub JALRIVIAGetCAClientListCompletedEventHandler(ByVal sender As Object, ByVal e As JALRIVIAGetCAClientListCompletedEventArgs)

    Public Class JALRIVIAGetCAClientListCompletedEventArgs
        Inherits JALRIVIACompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' The same rules apply to this operation as to the others: Result is a String and throws when
    ''' the call failed or was cancelled.
    ''' </summary>
    Public Delegate Sub SendEMailCompletedEventHandler(ByVal sender As Object, ByVal e As SendEMailCompletedEventArgs)

    Public Class SendEMailCompletedEventArgs
        Inherits JALRIVIACompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

End Namespace
