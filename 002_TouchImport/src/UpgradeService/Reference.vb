' Client-side proxy for a SOAP web service that offers seven remote operations: an upgrade check,
' listing, deleting, updating and adding update entries, and fetching a file's length and bytes.
' Each operation has a blocking method and a pair of async overloads. The blocking method sends
' its arguments through Invoke and casts the first result element. The async path sends through
' InvokeAsync with a callback that is created on first use, and that callback raises a typed
' completion event carrying an args object whose Result rethrows any failure. The Url and
' UseDefaultCredentials properties share one flag, so that changing the endpoint does not silently
' override a credential choice the caller made.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace UpgradeService

    ''' <summary>
    ''' Proxy class; the binding name and namespace here must match what the service declares, or
    ''' requests are not matched to its operations.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BeltarixUpgradeServiceSoap", [Namespace]:="http://www.obrimex.co.uk/")>  _
    Public Class BeltarixUpgradeService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Each callback field stays Nothing until the first async call of its operation, then is
        ''' reused for every later call of that operation.
        ''' </summary>
        Private UpgradeCheckOperationCompleted As System.Threading.SendOrPostCallback

        Private Get_Update_ListOperationCompleted As System.Threading.SendOrPostCallback

        Private Delete_Update_ItemOperationCompleted As System.Threading.SendOrPostCallback

        Private Update_Update_ItemOperationCompleted As System.Threading.SendOrPostCallback

        Private All_Update_ItemOperationCompleted As System.Threading.SendOrPostCallback

        Private GetUpdateLengthOperationCompleted As System.Threading.SendOrPostCallback

        Private GetUpdateFileOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Becomes True once credentials count as chosen, either by the caller through
        ''' UseDefaultCredentials or by the constructor for a non-local endpoint; while False, the
        ''' Url setter may turn default credentials off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' Takes the endpoint from application settings, so the target can change by configuration
        ''' without a rebuild.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.BeltarixPosImport_UpgradeService_BeltarixUpgrade
            ' A localhost endpoint on a port of 1024 or above gets default credentials switched
            ' on, with the flag left False so this automatic choice can be undone by a later Url
            ' change; for any other endpoint the flag is set True and credentials are left at the
            ' base default.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows rather than overrides, so the credential logic runs only when the property is
        ''' reached through this class's type; a reference typed as the base class sets the URL
        ''' without it.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Goes to MyBase directly so the flag stays False; using the shadowed property
                    ' here would mark the choice as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Any assignment through this property marks credentials as chosen, which stops the Url
        ''' setter from changing them afterwards.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' One completion event per async operation; each is raised only from that operation's
        ''' callback below.
        ''' </summary>
        Public Event UpgradeCheckCompleted As UpgradeCheckCompletedEventHandler

        Public Event Get_Update_ListCompleted As Get_Update_ListCompletedEventHandler

        Public Event Delete_Update_ItemCompleted As Delete_Update_ItemCompletedEventHandler

        Public Event Update_Update_ItemCompleted As Update_Update_ItemCompletedEventHandler

        Public Event All_Update_ItemCompleted As All_Update_ItemCompletedEventHandler

        Public Event GetUpdateLengthCompleted As GetUpdateLengthCompletedEventHandler

        Public Event GetUpdateFileCompleted As GetUpdateFileCompletedEventHandler

        ''' <summary>
        ''' Document-literal, wrapped style: the parameters travel as child elements of an element
        ''' named after the operation, under the namespace given here, and the action string must
        ''' equal the one the service expects.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.obrimex.co.uk/UpgradeCheck", RequestNamespace:="http://www.obrimex.co.uk/", ResponseNamespace:="http://www.obrimex.co.uk/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpgradeCheck(ByVal ApplicationID As String, ByVal Priority As Integer) As String
            ' Blocks until the response arrives; a SOAP fault from the service surfaces as an
            ' exception here rather than as a return value, and results(0) holds the single return
            ' value.
            Dim results() As Object = Me.Invoke("UpgradeCheck", New Object() {ApplicationID, Priority})
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' Overload without a state object; completions from such calls cannot be told apart by
        ''' UserState or cancelled individually.
        ''' </summary>
        Public Overloads Sub UpgradeCheckAsync(ByVal ApplicationID As String, ByVal Priority As Integer)
            Me.UpgradeCheckAsync(ApplicationID, Priority, Nothing)
        End Sub

        Public Overloads Sub UpgradeCheckAsync(ByVal ApplicationID As String, ByVal Priority As Integer, ByVal userState As Object)
            ' Binds the callback once per proxy instance so repeated async calls do not create a
            ' new delegate each time.
            If (Me.UpgradeCheckOperationCompleted Is Nothing) Then
                Me.UpgradeCheckOperationCompleted = AddressOf Me.OnUpgradeCheckOperationCompleted
            End If
            ' Returns at once; the callback later receives InvokeCompletedEventArgs, and under the
            ' event-based async pattern it is posted through the synchronization context current
            ' when this call was made.
            Me.InvokeAsync("UpgradeCheck", New Object() {ApplicationID, Priority}, Me.UpgradeCheckOperationCompleted, userState)
        End Sub

        Private Sub OnUpgradeCheckOperationCompleted(ByVal arg As Object)
            ' UpgradeCheckCompletedEvent is the hidden backing field Visual Basic creates for the
            ' event; when no handler is attached the result is dropped without being unpacked.
            If (Not (Me.UpgradeCheckCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are passed through unchanged, so a failed call
                ' still raises the event and the handler finds out only by reading Error or
                ' Result.
                RaiseEvent UpgradeCheckCompleted(Me, New UpgradeCheckCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes no parameters and answers with a DataTable, deserialized from the response by the
        ''' SOAP layer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.obrimex.co.uk/Get_Update_List", RequestNamespace:="http://www.obrimex.co.uk/", ResponseNamespace:="http://www.obrimex.co.uk/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_Update_List() As System.Data.DataTable
            ' New Object(-1) {} has an upper bound of -1, which gives an empty array: the request
            ' element carries no parameters.
            Dim results() As Object = Me.Invoke("Get_Update_List", New Object(-1) {})
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub Get_Update_ListAsync()
            Me.Get_Update_ListAsync(Nothing)
        End Sub

        ''' <summary>
        ''' Same lazy callback binding as the other async operations, keyed to this operation's own
        ''' field.
        ''' </summary>
        Public Overloads Sub Get_Update_ListAsync(ByVal userState As Object)
            If (Me.Get_Update_ListOperationCompleted Is Nothing) Then
                Me.Get_Update_ListOperationCompleted = AddressOf Me.OnGet_Update_ListOperationCompleted
            End If
            ' The same empty argument array as the blocking call; only the completion route
            ' differs.
            Me.InvokeAsync("Get_Update_List", New Object(-1) {}, Me.Get_Update_ListOperationCompleted, userState)
        End Sub

        Private Sub OnGet_Update_ListOperationCompleted(ByVal arg As Object)
            ' Skips the cast and the event when nobody listens, exactly as in the other callbacks.
            If (Not (Me.Get_Update_ListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Get_Update_ListCompleted(Me, New Get_Update_ListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes a single integer id and answers with a Boolean reported by the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.obrimex.co.uk/Delete_Update_Item", RequestNamespace:="http://www.obrimex.co.uk/", ResponseNamespace:="http://www.obrimex.co.uk/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Delete_Update_Item(ByVal id As Integer) As Boolean
            ' The Boolean comes straight from the service's reply; an exception here means the
            ' call itself failed.
            Dim results() As Object = Me.Invoke("Delete_Update_Item", New Object() {id})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub Delete_Update_ItemAsync(ByVal id As Integer)
            Me.Delete_Update_ItemAsync(id, Nothing)
        End Sub

        Public Overloads Sub Delete_Update_ItemAsync(ByVal id As Integer, ByVal userState As Object)
            If (Me.Delete_Update_ItemOperationCompleted Is Nothing) Then
                Me.Delete_Update_ItemOperationCompleted = AddressOf Me.OnDelete_Update_ItemOperationCompleted
            End If
            ' id is boxed into a one-element argument array, in the same order as the blocking
            ' call.
            Me.InvokeAsync("Delete_Update_Item", New Object() {id}, Me.Delete_Update_ItemOperationCompleted, userState)
        End Sub

        Private Sub OnDelete_Update_ItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.Delete_Update_ItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler reads the Boolean through Result, which rethrows if the call failed
                ' or was cancelled.
                RaiseEvent Delete_Update_ItemCompleted(Me, New Delete_Update_ItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Seven parameters; their order in the argument array below must follow this signature,
        ''' since the wrapped style maps them to request elements by position.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.obrimex.co.uk/Update_Update_Item", RequestNamespace:="http://www.obrimex.co.uk/", ResponseNamespace:="http://www.obrimex.co.uk/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Update_Update_Item(ByVal id As Integer, ByVal Application As String, ByVal Priority As Integer, ByVal Version As String, ByVal Updatedate As Date, ByVal filename As String, ByVal Notes As String) As Boolean
            ' Updatedate is a Date and is written as an XML dateTime value by the serializer.
            Dim results() As Object = Me.Invoke("Update_Update_Item", New Object() {id, Application, Priority, Version, Updatedate, filename, Notes})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub Update_Update_ItemAsync(ByVal id As Integer, ByVal Application As String, ByVal Priority As Integer, ByVal Version As String, ByVal Updatedate As Date, ByVal filename As String, ByVal Notes As String)
            ' Adds a Nothing user state and otherwise forwards all seven values unchanged.
            Me.Update_Update_ItemAsync(id, Application, Priority, Version, Updatedate, filename, Notes, Nothing)
        End Sub

        Public Overloads Sub Update_Update_ItemAsync(ByVal id As Integer, ByVal Application As String, ByVal Priority As Integer, ByVal Version As String, ByVal Updatedate As Date, ByVal filename As String, ByVal Notes As String, ByVal userState As Object)
            If (Me.Update_Update_ItemOperationCompleted Is Nothing) Then
                Me.Update_Update_ItemOperationCompleted = AddressOf Me.OnUpdate_Update_ItemOperationCompleted
            End If
            ' The array lists the arguments in the same order as the blocking call; reordering one
            ' without the other would send fields under the wrong element names.
            Me.InvokeAsync("Update_Update_Item", New Object() {id, Application, Priority, Version, Updatedate, filename, Notes}, Me.Update_Update_ItemOperationCompleted, userState)
        End Sub

        Private Sub OnUpdate_Update_ItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.Update_Update_ItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Update_Update_ItemCompleted(Me, New Update_Update_ItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same fields as Update_Update_Item without the id, sent to a separate operation that
        ''' answers with a Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.obrimex.co.uk/All_Update_Item", RequestNamespace:="http://www.obrimex.co.uk/", ResponseNamespace:="http://www.obrimex.co.uk/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function All_Update_Item(ByVal Application As String, ByVal Priority As Integer, ByVal Version As String, ByVal Updatedate As Date, ByVal filename As String, ByVal Notes As String) As Boolean
            ' Six arguments, starting at Application, since there is no id.
            Dim results() As Object = Me.Invoke("All_Update_Item", New Object() {Application, Priority, Version, Updatedate, filename, Notes})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub All_Update_ItemAsync(ByVal Application As String, ByVal Priority As Integer, ByVal Version As String, ByVal Updatedate As Date, ByVal filename As String, ByVal Notes As String)
            Me.All_Update_ItemAsync(Application, Priority, Version, Updatedate, filename, Notes, Nothing)
        End Sub

        Public Overloads Sub All_Update_ItemAsync(ByVal Application As String, ByVal Priority As Integer, ByVal Version As String, ByVal Updatedate As Date, ByVal filename As String, ByVal Notes As String, ByVal userState As Object)
            If (Me.All_Update_ItemOperationCompleted Is Nothing) Then
                Me.All_Update_ItemOperationCompleted = AddressOf Me.OnAll_Update_ItemOperationCompleted
            End If
            ' Argument order mirrors the blocking call above.
            Me.InvokeAsync("All_Update_Item", New Object() {Application, Priority, Version, Updatedate, filename, Notes}, Me.All_Update_ItemOperationCompleted, userState)
        End Sub

        Private Sub OnAll_Update_ItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.All_Update_ItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Completion reaches subscribers only through All_Update_ItemCompleted; no other
                ' event is raised for this operation.
                RaiseEvent All_Update_ItemCompleted(Me, New All_Update_ItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes a file name and answers with an Integer from the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.obrimex.co.uk/GetUpdateLength", RequestNamespace:="http://www.obrimex.co.uk/", ResponseNamespace:="http://www.obrimex.co.uk/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdateLength(ByVal filename As String) As Integer
            ' The Integer is unboxed from results(0) by CType.
            Dim results() As Object = Me.Invoke("GetUpdateLength", New Object() {filename})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub GetUpdateLengthAsync(ByVal filename As String)
            Me.GetUpdateLengthAsync(filename, Nothing)
        End Sub

        Public Overloads Sub GetUpdateLengthAsync(ByVal filename As String, ByVal userState As Object)
            If (Me.GetUpdateLengthOperationCompleted Is Nothing) Then
                Me.GetUpdateLengthOperationCompleted = AddressOf Me.OnGetUpdateLengthOperationCompleted
            End If
            ' filename is sent as given; no check or normalization happens on the client side.
            Me.InvokeAsync("GetUpdateLength", New Object() {filename}, Me.GetUpdateLengthOperationCompleted, userState)
        End Sub

        Private Sub OnGetUpdateLengthOperationCompleted(ByVal arg As Object)
            ' Same subscriber check as the other operations; the event args are only built when
            ' someone handles them.
            If (Not (Me.GetUpdateLengthCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUpdateLengthCompleted(Me, New GetUpdateLengthCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes a file name and answers with the file's content as a byte array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.obrimex.co.uk/GetUpdateFile", RequestNamespace:="http://www.obrimex.co.uk/", ResponseNamespace:="http://www.obrimex.co.uk/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdateFile(ByVal filename As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("GetUpdateFile", New Object() {filename})
            ' The whole file arrives in one response and is held in memory as a single array.
            Return CType(results(0),Byte())
        End Function

        Public Overloads Sub GetUpdateFileAsync(ByVal filename As String)
            Me.GetUpdateFileAsync(filename, Nothing)
        End Sub

        ''' <summary>
        ''' As with the other async operations, the callback is bound lazily and reused.
        ''' </summary>
        Public Overloads Sub GetUpdateFileAsync(ByVal filename As String, ByVal userState As Object)
            If (Me.GetUpdateFileOperationCompleted Is Nothing) Then
                Me.GetUpdateFileOperationCompleted = AddressOf Me.OnGetUpdateFileOperationCompleted
            End If
            Me.InvokeAsync("GetUpdateFile", New Object() {filename}, Me.GetUpdateFileOperationCompleted, userState)
        End Sub

        Private Sub OnGetUpdateFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUpdateFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Result on the args yields the decoded bytes, or rethrows if the download failed
                ' or was cancelled.
                RaiseEvent GetUpdateFileCompleted(Me, New GetUpdateFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Forwards to the base implementation, which cancels the pending request started with the
        ''' same userState; that request's completion event then reports Cancelled as True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A null URL counts as not local, so the constructor and Url setter can call this
            ' before any URL is set.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed URL, so a bad
            ' setting fails here, in the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    ''' <summary>
    ''' Handler signature for UpgradeCheckCompleted; e carries the string result or the failure.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub UpgradeCheckCompletedEventHandler(ByVal sender As Object, ByVal e As UpgradeCheckCompletedEventArgs)

    ''' <summary>
    ''' Keeps the raw result array from the async call and unpacks it only when Result is read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpgradeCheckCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly, in practice the proxy's callback, builds these
        ''' args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
                ' the call failed, or an InvalidOperationException when it was cancelled; this
                ' runs before results is touched, because results may be empty or Nothing after a
                ' failure.
                Me.RaiseExceptionIfNecessary
                ' The first element is the string the service returned.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handler signature for Get_Update_ListCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub Get_Update_ListCompletedEventHandler(ByVal sender As Object, ByVal e As Get_Update_ListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Get_Update_ListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw results for the list call; element 0 holds the DataTable.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Reading Result on a failed or cancelled call throws instead of returning Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast is reached only after the check above has passed.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handler signature for Delete_Update_ItemCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub Delete_Update_ItemCompletedEventHandler(ByVal sender As Object, ByVal e As Delete_Update_ItemCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Delete_Update_ItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw result array of the delete call, kept until Result is read.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Result throws on failure or cancellation, so False here only ever comes from the
        ''' service's own reply.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub Update_Update_ItemCompletedEventHandler(ByVal sender As Object, ByVal e As Update_Update_ItemCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Update_Update_ItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Boolean reply of the update operation, guarded by the same failure and cancellation
        ''' check.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handler signature for All_Update_ItemCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub All_Update_ItemCompletedEventHandler(ByVal sender As Object, ByVal e As All_Update_ItemCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class All_Update_ItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Same guarded Boolean unpacking as the other item operations.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handler signature for GetUpdateLengthCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetUpdateLengthCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpdateLengthCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUpdateLengthCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' The Integer is unboxed from element 0 only after the failure check, so a failed call
        ''' never yields a default 0.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handler signature for GetUpdateFileCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetUpdateFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetUpdateFileCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUpdateFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Returns the decoded file bytes; handlers should read Error or catch the exception before
        ''' using them.
        ''' </summary>
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the same array that arrived in the results, without copying it.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

End Namespace
