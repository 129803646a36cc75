' Client for a SOAP product-activation web service. ProductActivation sends a product name,
' version, key and computer-info bytes either synchronously through Invoke or asynchronously
' through InvokeAsync. An async completion goes through OnActivateProductOperationCompleted, which
' raises ActivateProductCompleted with args that expose the ActivationResult. The shadowed Url and
' UseDefaultCredentials properties share one flag. Through it, default credentials that were
' turned on automatically for a local endpoint are turned off when the URL moves to a remote host,
' unless the caller set them.
Option Strict On
Option Explicit On


Namespace gallanex
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ProductActivationSoap", [Namespace]:="http://gallanex.org/")>  _
    Partial Public Class ProductActivation
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first async call and reused by every later one; it routes completions to
        ''' OnActivateProductOperationCompleted.
        ''' </summary>
        Private ActivateProductOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were enabled automatically for a local URL; while
        ''' it is false, the Url setter may switch them back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url setter below, not straight to the base property.
            Me.Url = My.MySettings.Default.Z_MaestroApp_gallanex_ProductActivation
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' The shadowed setter sets the flag to True, so the next assignment must follow it
                ' to mark these credentials as automatic.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint, credentials are left to the caller and the Url setter
                ' never changes them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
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
                ' Any explicit assignment, True or False, pins the value against the Url setter.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event ActivateProductCompleted As ActivateProductCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gallanex.org/ActivateProduct", RequestNamespace:="http://gallanex.org/", ResponseNamespace:="http://gallanex.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateProduct(ByVal product As String, ByVal version As String, ByVal key As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal compInfo() As Byte) As ActivationResult
            ' The four arguments become the wrapped SOAP request, with compInfo sent as base64;
            ' element 0 of the reply is the deserialized ActivationResult.
            Dim results() As Object = Me.Invoke("ActivateProduct", New Object() {product, version, key, compInfo})
            Return CType(results(0),ActivationResult)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ActivateProductAsync(ByVal product As String, ByVal version As String, ByVal key As String, ByVal compInfo() As Byte)
            Me.ActivateProductAsync(product, version, key, compInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ActivateProductAsync(ByVal product As String, ByVal version As String, ByVal key As String, ByVal compInfo() As Byte, ByVal userState As Object)
            If (Me.ActivateProductOperationCompleted Is Nothing) Then
                Me.ActivateProductOperationCompleted = AddressOf Me.OnActivateProductOperationCompleted
            End If
            ' userState comes back in the completion args and is the key that CancelAsync uses to
            ' pick this call.
            Me.InvokeAsync("ActivateProduct", New Object() {product, version, key, compInfo}, Me.ActivateProductOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs on completion of an async call; if no handler is subscribed, the result is
        ''' discarded.
        ''' </summary>
        Private Sub OnActivateProductOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActivateProductCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied into the event args, so
                ' handlers must check Error and Cancelled before reading Result.
                RaiseEvent ActivateProductCompleted(Me, New ActivateProductCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending async call started with the same userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://gallanex.org/")>  _
    Partial Public Class ActivationResult
        
        ''' <summary>
        ''' Filled by XmlSerializer from the response; each property below just wraps one of these
        ''' fields.
        ''' </summary>
        Private activationSuccessfulField As Boolean
        
        ''' <summary>
        ''' Travels as base64 text in the XML and is held here as decoded bytes.
        ''' </summary>
        Private signedMsgField() As Byte
        
        ''' <summary>
        ''' Text of the response's Error element; the property name is bracketed because Error is a
        ''' Visual Basic keyword.
        ''' </summary>
        Private errorField As String
        
        '''<remarks/>
        Public Property ActivationSuccessful() As Boolean
            Get
                Return Me.activationSuccessfulField
            End Get
            Set
                Me.activationSuccessfulField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property SignedMsg() As Byte()
            Get
                Return Me.signedMsgField
            End Get
            Set
                Me.signedMsgField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property [Error]() As String
            Get
                Return Me.errorField
            End Get
            Set
                Me.errorField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ActivateProductCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The Results array from the completed invoke; element 0 holds the ActivationResult.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ActivationResult
            Get
                ' Throws if the call was cancelled or failed, so reading Result is only valid
                ' after a successful completion.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ActivationResult)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub ActivateProductCompletedEventHandler(ByVal sender As Object, ByVal e As ActivateProductCompletedEventArgs)
    
End Namespace
