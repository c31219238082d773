' Client proxy that calls a SOAP web service with two operations, HellowWorld and Tatsujin4Regist,
' each available as a blocking call and as an event-based asynchronous call. The constructor reads
' the endpoint from the PlusFS_T4R_Regist setting. The shadowed Url and UseDefaultCredentials
' properties track whether credentials were chosen by the caller, so a localhost endpoint gets
' default credentials automatically and loses them if the Url later moves off localhost. Each
' asynchronous call hands InvokeAsync a cached callback. That callback wraps the finished call's
' results in typed event args and raises the matching Completed event, whose Result property
' rethrows any failure before returning the string.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="RegistSoap", [Namespace]:="http://cyvinex.co.jp/")>  _
Public Class Regist
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Private HellowWorldOperationCompleted As System.Threading.SendOrPostCallback
    
    Private Tatsujin4RegistOperationCompleted As System.Threading.SendOrPostCallback
    
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' Assigning through the shadowed Url property, not MyBase, runs its credential check
        ' before the flag below is set.
        Me.Url = My.MySettings.Default.PlusFS_T4R_Regist
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            ' The UseDefaultCredentials setter just called sets the flag to true, so this reset
            ' must come after it. Otherwise the Url setter would never switch credentials back off
            ' when leaving localhost.
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' A non-local endpoint is treated as if credentials were set explicitly, so later Url
            ' changes never alter them.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            ' Default credentials are dropped only when all three hold: the old Url is local, the
            ' caller never set credentials, and the new Url is not local.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                ' Writes to MyBase so the explicit-set flag stays false.
                MyBase.UseDefaultCredentials = false
            End If
            MyBase.Url = value
        End Set
    End Property
    
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            MyBase.UseDefaultCredentials = value
            ' Any caller assignment, even one matching the current value, stops the Url setter
            ' from changing credentials afterwards.
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    '''<remarks/>
    Public Event HellowWorldCompleted As HellowWorldCompletedEventHandler
    
    '''<remarks/>
    Public Event Tatsujin4RegistCompleted As Tatsujin4RegistCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://cyvinex.co.jp/HellowWorld", RequestNamespace:="http://cyvinex.co.jp/", ResponseNamespace:="http://cyvinex.co.jp/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function HellowWorld() As String
        ' The operation takes no parameters, so an empty argument array is sent. The returned
        ' string is the first element of the results.
        Dim results() As Object = Me.Invoke("HellowWorld", New Object(-1) {})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub HellowWorldAsync()
        Me.HellowWorldAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub HellowWorldAsync(ByVal userState As Object)
        If (Me.HellowWorldOperationCompleted Is Nothing) Then
            ' The delegate is created on first use and reused for every later asynchronous call.
            Me.HellowWorldOperationCompleted = AddressOf Me.OnHellowWorldOperationCompleted
        End If
        Me.InvokeAsync("HellowWorld", New Object(-1) {}, Me.HellowWorldOperationCompleted, userState)
    End Sub
    
    Private Sub OnHellowWorldOperationCompleted(ByVal arg As Object)
        ' HellowWorldCompletedEvent is the event's backing delegate. If no handler is attached,
        ' the completion is dropped without building event args.
        If (Not (Me.HellowWorldCompletedEvent) Is Nothing) Then
            ' InvokeAsync always delivers an InvokeCompletedEventArgs here, carrying the results,
            ' the error, the cancel flag and the caller's userState.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent HellowWorldCompleted(Me, New HellowWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://cyvinex.co.jp/Tatsujin4Regist", RequestNamespace:="http://cyvinex.co.jp/", ResponseNamespace:="http://cyvinex.co.jp/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function Tatsujin4Regist(ByVal IinName As String, ByVal Zip As String, ByVal J1 As String, ByVal J2 As String, ByVal J3 As String, ByVal Tel As String, ByVal Fax As String, ByVal Pid As String, ByVal Tid As String, ByVal PCName As String, ByVal Mem As String, ByVal CPU As String, ByVal UPID As String) As String
        ' The array order must match the service's parameter order, because the values are sent
        ' positionally in this sequence.
        Dim results() As Object = Me.Invoke("Tatsujin4Regist", New Object() {IinName, Zip, J1, J2, J3, Tel, Fax, Pid, Tid, PCName, Mem, CPU, UPID})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub Tatsujin4RegistAsync(ByVal IinName As String, ByVal Zip As String, ByVal J1 As String, ByVal J2 As String, ByVal J3 As String, ByVal Tel As String, ByVal Fax As String, ByVal Pid As String, ByVal Tid As String, ByVal PCName As String, ByVal Mem As String, ByVal CPU As String, ByVal UPID As String)
        ' Passes Nothing as userState, so this call cannot be told apart from other pending calls
        ' for cancellation.
        Me.Tatsujin4RegistAsync(IinName, Zip, J1, J2, J3, Tel, Fax, Pid, Tid, PCName, Mem, CPU, UPID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub Tatsujin4RegistAsync(ByVal IinName As String, ByVal Zip As String, ByVal J1 As String, ByVal J2 As String, ByVal J3 As String, ByVal Tel As String, ByVal Fax As String, ByVal Pid As String, ByVal Tid As String, ByVal PCName As String, ByVal Mem As String, ByVal CPU As String, ByVal UPID As String, ByVal userState As Object)
        If (Me.Tatsujin4RegistOperationCompleted Is Nothing) Then
            Me.Tatsujin4RegistOperationCompleted = AddressOf Me.OnTatsujin4RegistOperationCompleted
        End If
        ' Uses the same argument order as the blocking call and the same lazily created callback
        ' pattern as HellowWorldAsync.
        Me.InvokeAsync("Tatsujin4Regist", New Object() {IinName, Zip, J1, J2, J3, Tel, Fax, Pid, Tid, PCName, Mem, CPU, UPID}, Me.Tatsujin4RegistOperationCompleted, userState)
    End Sub
    
    Private Sub OnTatsujin4RegistOperationCompleted(ByVal arg As Object)
        ' Skips raising the event when no handler is subscribed.
        If (Not (Me.Tatsujin4RegistCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent Tatsujin4RegistCompleted(Me, New Tatsujin4RegistCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Cancels the pending asynchronous call that was started with this same userState object.
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' Decides whether the credential logic treats a URL as a local development endpoint.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            ' Nothing and the empty string are never local.
            Return false
        End If
        ' A relative or malformed URL throws UriFormatException here instead of returning false.
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class HellowWorldCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the service's return values. Element 0 is the response string.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Throws if the call failed or was cancelled, so results are read only after a
            ' successful call.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class Tatsujin4RegistCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' The results array is kept as passed and read only through Result.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Same guard as HellowWorldCompletedEventArgs.Result. A cancelled or failed
            ' registration throws instead of returning a string.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
Public Delegate Sub HellowWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HellowWorldCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
Public Delegate Sub Tatsujin4RegistCompletedEventHandler(ByVal sender As Object, ByVal e As Tatsujin4RegistCompletedEventArgs)
