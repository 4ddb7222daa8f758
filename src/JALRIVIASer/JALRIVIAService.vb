Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace JALRIVIASer
    
    ''' <summary>
    ''' SOAP client for the remote service. Each operation has a blocking call, two async overloads
    ''' and a private callback that raises a matching Completed event. Operation names, parameter
    ''' order and the action strings in the attributes must match the service contract, or the
    ''' server will reject the call or read the fields wrong.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="JALRIVIAServiceSoap", [Namespace]:="lanlefen.in")>  _
    Public Class JALRIVIAService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the delegate that InvokeAsync calls back when a DownCSIFile request finishes. It
        ''' points at OnDownCSIFileOperationCompleted, not at the caller's handlers, which attach to
        ''' DownCSIFileCompleted instead.
        ''' </summary>
        Private DownCSIFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The ten OperationCompleted fields pair one-to-one with the ten operations. A new
        ''' operation needs its own field, event and callback, because sharing one would send a
        ''' reply to the wrong event.
        ''' </summary>
        Private ChkITaxLoginOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for JALRIVIAGet26AS, bound to OnJALRIVIAGet26ASOperationCompleted on
        ''' first use.
        ''' </summary>
        Private JALRIVIAGet26ASOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for JALRIVIAGetITRV, bound to OnJALRIVIAGetITRVOperationCompleted on
        ''' first use.
        ''' </summary>
        Private JALRIVIAGetITRVOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for JALRIVIAGetACK, bound to OnJALRIVIAGetACKOperationCompleted on
        ''' first use.
        ''' </summary>
        Private JALRIVIAGetACKOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for JALRIVIAGetRefundStatus, bound to its matching callback on first
        ''' use.
        ''' </summary>
        Private JALRIVIAGetRefundStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for JALRIVIAGetReturns, bound to its matching callback on first use.
        ''' </summary>
        Private JALRIVIAGetReturnsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for JALRIVIAGetCAList, bound to its matching callback on first use.
        ''' </summary>
        Private JALRIVIAGetCAListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for JALRIVIAGetCAClientList, bound to its matching callback on first
        ''' use.
        ''' </summary>
        Private JALRIVIAGetCAClientListOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion delegate for SendEMail, bound to OnSendEMailOperationCompleted on first use.
        ''' </summary>
        Private SendEMailOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether UseDefaultCredentials came from the caller rather than from the
        ''' constructor's localhost check. The Url setter only undoes the value when it was set
        ''' automatically.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Only the endpoint and the credential flag are set here. Timeout, proxy and other
        ''' transport settings keep the base class defaults until a caller changes them.
        ''' </summary>
        Public Sub New()
            ' VB requires the base constructor as the first statement, so the Url and credential
            ' properties below are written to a fully built base object.
            MyBase.New
            ' Reads the endpoint from application settings. This goes through the shadowed Url
            ' setter while MyBase.Url is still Nothing, so no credential reset happens here.
            Me.Url = My.MySettings.Default.AuditManager_in_quanolin_www_JALRIVIAService
            ' A localhost endpoint on port 1024 or above gets the current Windows user's
            ' credentials, and they are marked as not explicitly chosen.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed UseDefaultCredentials setter, which also sets
                ' useDefaultCredentialsSetExplicitly to True. The next line must come after it to
                ' undo that. If the two lines were swapped, the flag would stay True and the Url
                ' setter could not clear these credentials.
                Me.UseDefaultCredentials = true
                ' Example: with an endpoint on localhost port 8080, the constructor ends with
                ' UseDefaultCredentials True and this flag False. That is the one combination the
                ' Url setter acts on.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint the flag is set to true, so a later Url change never
                ' touches credentials the constructor did not switch on.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Declared with Shadows, not Overrides. Code that holds this object through a
        ''' SoapHttpClientProtocol or WebClientProtocol variable reaches the base Url directly and
        ''' skips the credential check below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads the base value, so the shadowed getter and the base property always agree.
                Return MyBase.Url
            End Get
            Set
                ' Clears default credentials only when moving from a local endpoint to a non-local
                ' one, and only if the constructor set them. This keeps the current user's
                ' credentials from being sent on to the new host. A value the caller assigned is
                ' left alone.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used instead of Me so the flag stays False, because the shadowed
                    ' setter would mark the value explicit. Moving back to a local Url later does
                    ' not turn credentials on again, since nothing in this setter sets them to
                    ' True.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored after the check, because the check needs the old MyBase.Url. Example: old
                ' value localhost on 8080, new value another host on 443, flag False. All three
                ' conditions hold, so credentials are cleared and then the new Url is saved.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed like Url. Only assignments made through this class's type mark the value
        ''' explicit. An assignment through a base-typed variable changes the credentials but leaves
        ''' the flag as it was.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Any assignment, even False, marks the value as explicit, so later Url changes
                ' will no longer reset it.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised from OnDownCSIFileOperationCompleted when a DownCSIFileAsync call ends, whether
        ''' it succeeded, failed or was cancelled. The blocking DownCSIFile never raises it.
        ''' </summary>
        Public Event DownCSIFileCompleted As DownCSIFileCompletedEventHandler
        
        ''' <summary>
        ''' Raised for ChkITaxLoginAsync calls only. The blocking ChkITaxLogin returns its value
        ''' directly.
        ''' </summary>
        Public Event ChkITaxLoginCompleted As ChkITaxLoginCompletedEventHandler
        
        ''' <summary>
        ''' Raised for JALRIVIAGet26ASAsync. The args carry the raw Results array from which the
        ''' handler's result is read.
        ''' </summary>
        Public Event JALRIVIAGet26ASCompleted As JALRIVIAGet26ASCompletedEventHandler
        
        Public Event JALRIVIAGetITRVCompleted As JALRIVIAGetITRVCompletedEventHandler
        
        Public Event JALRIVIAGetACKCompleted As JALRIVIAGetACKCompletedEventHandler
        
        Public Event JALRIVIAGetRefundStatusCompleted As JALRIVIAGetRefundStatusCompletedEventHandler
        
        ''' <summary>
        ''' Raised for JALRIVIAGetReturnsAsync. As with the other events, the sender is this proxy
        ''' instance.
        ''' </summary>
        Public Event JALRIVIAGetReturnsCompleted As JALRIVIAGetReturnsCompletedEventHandler
        
        Public Event JALRIVIAGetCAListCompleted As JALRIVIAGetCAListCompletedEventHandler
        
        Public Event JALRIVIAGetCAClientListCompleted As JALRIVIAGetCAClientListCompletedEventHandler
        
        ''' <summary>
        ''' Raised for SendEMailAsync. The UserState in its args is the object given to the
        ''' six-argument-plus-state overload, or Nothing.
        ''' </summary>
        Public Event SendEMailCompleted As SendEMailCompletedEventHandler
        
        ''' <summary>
        ''' Wrapped literal style sends the arguments as child elements of one element named after
        ''' the operation. The parameter names Tan, Fdate and Tdate become those element names, so
        ''' renaming a parameter changes what goes on the wire even when the order stays the same.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("lanlefen.in/DownCSIFile", RequestNamespace:="lanlefen.in", ResponseNamespace:="lanlefen.in", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DownCSIFile(ByVal Tan As String, ByVal Fdate As String, ByVal Tdate As String) As String
            ' Invoke sends the arguments by position and blocks the calling thread, including the
            ' UI thread, until the reply arrives or Timeout runs out. Server faults surface as
            ' SoapException and transport failures as WebException. results(0) is the single
            ' return element.
            Dim results() As Object = Me.Invoke("DownCSIFile", New Object() {Tan, Fdate, Tdate})
            ' A Nothing in results(0) passes through the cast as Nothing, so callers may get
            ' Nothing rather than an empty string.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards Nothing as userState. The completed event then reports Nothing as its
        ''' UserState, and two such replies cannot be told apart by state.
        ''' </summary>
        Public Overloads Sub DownCSIFileAsync(ByVal Tan As String, ByVal Fdate As String, ByVal Tdate As String)
            Me.DownCSIFileAsync(Tan, Fdate, Tdate, Nothing)
        End Sub
        
        Public Overloads Sub DownCSIFileAsync(ByVal Tan As String, ByVal Fdate As String, ByVal Tdate As String, ByVal userState As Object)
            ' The completion delegate is created on the first async call and reused for every
            ' later call of this operation.
            If (Me.DownCSIFileOperationCompleted Is Nothing) Then
                ' AddressOf binds to this instance, so the cached delegate keeps sending replies
                ' to this proxy's own events.
                Me.DownCSIFileOperationCompleted = AddressOf Me.OnDownCSIFileOperationCompleted
            End If
            ' InvokeAsync returns at once. A non-Nothing userState must differ from that of any
            ' call still pending, and it is the only handle CancelAsync can use to find the call.
            Me.InvokeAsync("DownCSIFile", New Object() {Tan, Fdate, Tdate}, Me.DownCSIFileOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs through the synchronization context captured when the call started, so under
        ''' Windows Forms the event is raised on the thread that made the call.
        ''' </summary>
        Private Sub OnDownCSIFileOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the reply and any error are discarded without notice.
            If (Not (Me.DownCSIFileCompletedEvent) Is Nothing) Then
                ' InvokeAsync passes its InvokeCompletedEventArgs through as arg. The cast would
                ' throw InvalidCastException if any other object arrived.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' When invokeArgs.Error is set or Cancelled is true, the Results array holds no
                ' usable value.
                RaiseEvent DownCSIFileCompleted(Me, New DownCSIFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wrapped literal layout as DownCSIFile. Here the element names come from userId, Pwd
        ''' and DOB.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("lanlefen.in/ChkITaxLogin", RequestNamespace:="lanlefen.in", ResponseNamespace:="lanlefen.in", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ChkITaxLogin(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String) As String
            ' Pwd and DOB go out as plain string elements in the request body. Nothing in this
            ' method hashes or masks them.
            Dim results() As Object = Me.Invoke("ChkITaxLogin", New Object() {userId, Pwd, DOB})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState to the five-argument version.
        ''' </summary>
        Public Overloads Sub ChkITaxLoginAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String)
            Me.ChkITaxLoginAsync(userId, Pwd, DOB, Nothing)
        End Sub
        
        Public Overloads Sub ChkITaxLoginAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal userState As Object)
            If (Me.ChkITaxLoginOperationCompleted Is Nothing) Then
                Me.ChkITaxLoginOperationCompleted = AddressOf Me.OnChkITaxLoginOperationCompleted
            End If
            ' The credential fields sit in the request body, so they share the transport used by
            ' Url.
            Me.InvokeAsync("ChkITaxLogin", New Object() {userId, Pwd, DOB}, Me.ChkITaxLoginOperationCompleted, userState)
        End Sub
        
        Private Sub OnChkITaxLoginOperationCompleted(ByVal arg As Object)
            ' ChkITaxLoginCompletedEvent is the hidden backing field VB creates for the
            ' ChkITaxLoginCompleted event. The check runs when the reply is dispatched, so
            ' handlers attached after that moment miss this reply.
            If (Not (Me.ChkITaxLoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ChkITaxLoginCompleted(Me, New ChkITaxLoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base64Binary data type on the return value tells the XML serializer to decode the
        ''' element text into bytes. The caller therefore gets raw content, not encoded text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("lanlefen.in/JALRIVIAGet26AS", RequestNamespace:="lanlefen.in", ResponseNamespace:="lanlefen.in", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function JALRIVIAGet26AS(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal assYear As String, ByVal SCode As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Five arguments in the order userId, Pwd, DOB, assYear, SCode. JALRIVIAGetITRV and
            ' JALRIVIAGetACK send the same five in the same order.
            Dim results() As Object = Me.Invoke("JALRIVIAGet26AS", New Object() {userId, Pwd, DOB, assYear, SCode})
            ' CType passes Nothing through unchanged. A missing element gives Nothing rather than
            ' an empty array, so callers should test for both.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub JALRIVIAGet26ASAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal assYear As String, ByVal SCode As String)
            Me.JALRIVIAGet26ASAsync(userId, Pwd, DOB, assYear, SCode, Nothing)
        End Sub
        
        Public Overloads Sub JALRIVIAGet26ASAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal assYear As String, ByVal SCode As String, ByVal userState As Object)
            If (Me.JALRIVIAGet26ASOperationCompleted Is Nothing) Then
                Me.JALRIVIAGet26ASOperationCompleted = AddressOf Me.OnJALRIVIAGet26ASOperationCompleted
            End If
            ' The array order must match the blocking JALRIVIAGet26AS call, because Invoke and
            ' InvokeAsync map array slots to parameters by index.
            Me.InvokeAsync("JALRIVIAGet26AS", New Object() {userId, Pwd, DOB, assYear, SCode}, Me.JALRIVIAGet26ASOperationCompleted, userState)
        End Sub
        
        Private Sub OnJALRIVIAGet26ASOperationCompleted(ByVal arg As Object)
            If (Not (Me.JALRIVIAGet26ASCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent JALRIVIAGet26ASCompleted(Me, New JALRIVIAGet26ASCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same byte array return and inputs as JALRIVIAGet26AS. Only the operation name and action
        ''' string differ, so a mixed-up name here would call the other operation with no error.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("lanlefen.in/JALRIVIAGetITRV", RequestNamespace:="lanlefen.in", ResponseNamespace:="lanlefen.in", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function JALRIVIAGetITRV(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal assYear As String, ByVal SCode As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("JALRIVIAGetITRV", New Object() {userId, Pwd, DOB, assYear, SCode})
            ' Nothing passes through this cast unchanged, as in JALRIVIAGet26AS.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub JALRIVIAGetITRVAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal assYear As String, ByVal SCode As String)
            Me.JALRIVIAGetITRVAsync(userId, Pwd, DOB, assYear, SCode, Nothing)
        End Sub
        
        Public Overloads Sub JALRIVIAGetITRVAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal assYear As String, ByVal SCode As String, ByVal userState As Object)
            If (Me.JALRIVIAGetITRVOperationCompleted Is Nothing) Then
                Me.JALRIVIAGetITRVOperationCompleted = AddressOf Me.OnJALRIVIAGetITRVOperationCompleted
            End If
            Me.InvokeAsync("JALRIVIAGetITRV", New Object() {userId, Pwd, DOB, assYear, SCode}, Me.JALRIVIAGetITRVOperationCompleted, userState)
        End Sub
        
        Private Sub OnJALRIVIAGetITRVOperationCompleted(ByVal arg As Object)
            If (Not (Me.JALRIVIAGetITRVCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent JALRIVIAGetITRVCompleted(Me, New JALRIVIAGetITRVCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same five inputs as JALRIVIAGetITRV but a String return, so the response element is read
        ''' as text and not decoded from base64.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("lanlefen.in/JALRIVIAGetACK", RequestNamespace:="lanlefen.in", ResponseNamespace:="lanlefen.in", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function JALRIVIAGetACK(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal assYear As String, ByVal SCode As String) As String
            Dim results() As Object = Me.Invoke("JALRIVIAGetACK", New Object() {userId, Pwd, DOB, assYear, SCode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub JALRIVIAGetACKAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal assYear As String, ByVal SCode As String)
            Me.JALRIVIAGetACKAsync(userId, Pwd, DOB, assYear, SCode, Nothing)
        End Sub
        
        Public Overloads Sub JALRIVIAGetACKAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal assYear As String, ByVal SCode As String, ByVal userState As Object)
            If (Me.JALRIVIAGetACKOperationCompleted Is Nothing) Then
                Me.JALRIVIAGetACKOperationCompleted = AddressOf Me.OnJALRIVIAGetACKOperationCompleted
            End If
            Me.InvokeAsync("JALRIVIAGetACK", New Object() {userId, Pwd, DOB, assYear, SCode}, Me.JALRIVIAGetACKOperationCompleted, userState)
        End Sub
        
        Private Sub OnJALRIVIAGetACKOperationCompleted(ByVal arg As Object)
            If (Not (Me.JALRIVIAGetACKCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent JALRIVIAGetACKCompleted(Me, New JALRIVIAGetACKCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Four inputs. Unlike the three operations above there is no assYear, so SCode moves to
        ''' the fourth slot of the array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("lanlefen.in/JALRIVIAGetRefundStatus", RequestNamespace:="lanlefen.in", ResponseNamespace:="lanlefen.in", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function JALRIVIAGetRefundStatus(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String) As String
            Dim results() As Object = Me.Invoke("JALRIVIAGetRefundStatus", New Object() {userId, Pwd, DOB, SCode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub JALRIVIAGetRefundStatusAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String)
            Me.JALRIVIAGetRefundStatusAsync(userId, Pwd, DOB, SCode, Nothing)
        End Sub
        
        Public Overloads Sub JALRIVIAGetRefundStatusAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String, ByVal userState As Object)
            If (Me.JALRIVIAGetRefundStatusOperationCompleted Is Nothing) Then
                Me.JALRIVIAGetRefundStatusOperationCompleted = AddressOf Me.OnJALRIVIAGetRefundStatusOperationCompleted
            End If
            ' The four-slot array here must keep SCode last, matching the blocking
            ' JALRIVIAGetRefundStatus call.
            Me.InvokeAsync("JALRIVIAGetRefundStatus", New Object() {userId, Pwd, DOB, SCode}, Me.JALRIVIAGetRefundStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OnJALRIVIAGetRefundStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.JALRIVIAGetRefundStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent JALRIVIAGetRefundStatusCompleted(Me, New JALRIVIAGetRefundStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shares the four-input shape of JALRIVIAGetRefundStatus and differs only in operation
        ''' name and action string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("lanlefen.in/JALRIVIAGetReturns", RequestNamespace:="lanlefen.in", ResponseNamespace:="lanlefen.in", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function JALRIVIAGetReturns(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String) As String
            Dim results() As Object = Me.Invoke("JALRIVIAGetReturns", New Object() {userId, Pwd, DOB, SCode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub JALRIVIAGetReturnsAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String)
            Me.JALRIVIAGetReturnsAsync(userId, Pwd, DOB, SCode, Nothing)
        End Sub
        
        Public Overloads Sub JALRIVIAGetReturnsAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String, ByVal userState As Object)
            If (Me.JALRIVIAGetReturnsOperationCompleted Is Nothing) Then
                Me.JALRIVIAGetReturnsOperationCompleted = AddressOf Me.OnJALRIVIAGetReturnsOperationCompleted
            End If
            Me.InvokeAsync("JALRIVIAGetReturns", New Object() {userId, Pwd, DOB, SCode}, Me.JALRIVIAGetReturnsOperationCompleted, userState)
        End Sub
        
        Private Sub OnJALRIVIAGetReturnsOperationCompleted(ByVal arg As Object)
            If (Not (Me.JALRIVIAGetReturnsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent JALRIVIAGetReturnsCompleted(Me, New JALRIVIAGetReturnsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same four-input shape as JALRIVIAGetReturns. The String result is passed back without
        ''' parsing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("lanlefen.in/JALRIVIAGetCAList", RequestNamespace:="lanlefen.in", ResponseNamespace:="lanlefen.in", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function JALRIVIAGetCAList(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String) As String
            Dim results() As Object = Me.Invoke("JALRIVIAGetCAList", New Object() {userId, Pwd, DOB, SCode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub JALRIVIAGetCAListAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String)
            Me.JALRIVIAGetCAListAsync(userId, Pwd, DOB, SCode, Nothing)
        End Sub
        
        Public Overloads Sub JALRIVIAGetCAListAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String, ByVal userState As Object)
            If (Me.JALRIVIAGetCAListOperationCompleted Is Nothing) Then
                Me.JALRIVIAGetCAListOperationCompleted = AddressOf Me.OnJALRIVIAGetCAListOperationCompleted
            End If
            Me.InvokeAsync("JALRIVIAGetCAList", New Object() {userId, Pwd, DOB, SCode}, Me.JALRIVIAGetCAListOperationCompleted, userState)
        End Sub
        
        Private Sub OnJALRIVIAGetCAListOperationCompleted(ByVal arg As Object)
            If (Not (Me.JALRIVIAGetCAListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent JALRIVIAGetCAListCompleted(Me, New JALRIVIAGetCAListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same four-input shape as JALRIVIAGetCAList, sent under its own operation name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("lanlefen.in/JALRIVIAGetCAClientList", RequestNamespace:="lanlefen.in", ResponseNamespace:="lanlefen.in", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function JALRIVIAGetCAClientList(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String) As String
            Dim results() As Object = Me.Invoke("JALRIVIAGetCAClientList", New Object() {userId, Pwd, DOB, SCode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub JALRIVIAGetCAClientListAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String)
            Me.JALRIVIAGetCAClientListAsync(userId, Pwd, DOB, SCode, Nothing)
        End Sub
        
        Public Overloads Sub JALRIVIAGetCAClientListAsync(ByVal userId As String, ByVal Pwd As String, ByVal DOB As String, ByVal SCode As String, ByVal userState As Object)
            If (Me.JALRIVIAGetCAClientListOperationCompleted Is Nothing) Then
                Me.JALRIVIAGetCAClientListOperationCompleted = AddressOf Me.OnJALRIVIAGetCAClientListOperationCompleted
            End If
            Me.InvokeAsync("JALRIVIAGetCAClientList", New Object() {userId, Pwd, DOB, SCode}, Me.JALRIVIAGetCAClientListOperationCompleted, userState)
        End Sub
        
        Private Sub OnJALRIVIAGetCAClientListOperationCompleted(ByVal arg As Object)
            If (Not (Me.JALRIVIAGetCAClientListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent JALRIVIAGetCAClientListCompleted(Me, New JALRIVIAGetCAClientListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Eleven parameters. IsHtmlFormat and EnableSSl are serialized as XML booleans and Port as
        ''' an integer. Because they are value types, they are sent even when left at False or 0.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("lanlefen.in/SendEMail", RequestNamespace:="lanlefen.in", ResponseNamespace:="lanlefen.in", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendEMail(ByVal MailFrom As String, ByVal MailFromName As String, ByVal MailTo As String, ByVal Subject As String, ByVal TextMessage As String, ByVal IsHtmlFormat As Boolean, ByVal Pwd As String, ByVal HostName As String, ByVal Port As Integer, ByVal EnableSSl As Boolean, ByVal SCODE As String) As String
            ' Position matters: Pwd is seventh and SCODE eleventh. Swapping two slots would send
            ' the values under each other's element names without any error on this side.
            Dim results() As Object = Me.Invoke("SendEMail", New Object() {MailFrom, MailFromName, MailTo, Subject, TextMessage, IsHtmlFormat, Pwd, HostName, Port, EnableSSl, SCODE})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SendEMailAsync(ByVal MailFrom As String, ByVal MailFromName As String, ByVal MailTo As String, ByVal Subject As String, ByVal TextMessage As String, ByVal IsHtmlFormat As Boolean, ByVal Pwd As String, ByVal HostName As String, ByVal Port As Integer, ByVal EnableSSl As Boolean, ByVal SCODE As String)
            ' Passes Nothing as the twelfth argument, userState.
            Me.SendEMailAsync(MailFrom, MailFromName, MailTo, Subject, TextMessage, IsHtmlFormat, Pwd, HostName, Port, EnableSSl, SCODE, Nothing)
        End Sub
        
        Public Overloads Sub SendEMailAsync(ByVal MailFrom As String, ByVal MailFromName As String, ByVal MailTo As String, ByVal Subject As String, ByVal TextMessage As String, ByVal IsHtmlFormat As Boolean, ByVal Pwd As String, ByVal HostName As String, ByVal Port As Integer, ByVal EnableSSl As Boolean, ByVal SCODE As String, ByVal userState As Object)
            If (Me.SendEMailOperationCompleted Is Nothing) Then
                Me.SendEMailOperationCompleted = AddressOf Me.OnSendEMailOperationCompleted
            End If
            ' The array here must list the same arguments, in the same order, as the blocking
            ' SendEMail call.
            Me.InvokeAsync("SendEMail", New Object() {MailFrom, MailFromName, MailTo, Subject, TextMessage, IsHtmlFormat, Pwd, HostName, Port, EnableSSl, SCODE}, Me.SendEMailOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendEMailOperationCompleted(ByVal arg As Object)
            ' SendEMailCompletedEvent is the backing field of SendEMailCompleted. With no
            ' handlers, the reply for this operation is dropped here.
            If (Not (Me.SendEMailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendEMailCompleted(Me, New SendEMailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels only the pending call started with this same userState object. Calls started
        ''' with Nothing as their state cannot be singled out.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards the same object reference, and the base class matches the pending call by
            ' that reference.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether the constructor grants default credentials and whether the Url setter
        ''' may clear them. Both uses call it on a full URL string.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing or an empty URL is treated as not local, so that case never changes
                ' credentials.
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw. A bad Url setting
            ' therefore fails the constructor rather than returning False.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Port is checked before host. Example: a localhost URL with no explicit port over
            ' http reports Port 80, fails the 1024 test and returns False, while the same host on
            ' 8080 returns True. A loopback address written as digits fails the host comparison.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' The host matched localhost ignoring case, and the port is 1024 or higher.
                Return true
            End If
            ' Any other host, or localhost on a port below 1024, counts as not local.
            Return false
        End Function
    End Class
    
End Namespace
