Option Compare Text
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace QMRemote
    
    ''' <summary>
    ''' The binding name and namespace here, and the action and namespace URIs on each method below,
    ''' must match the service's WSDL exactly. If any of them differs, requests are built with the
    ''' wrong SOAP action or element namespace and the service rejects them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ScoringKeyServiceSoap", [Namespace]:="http://www.draletra.com/api/ScoringKeyService"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ScoringKeyService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' There is one completion delegate per operation. Each is created on the first async call
        ''' to that operation and reused after that, so repeated calls do not allocate a new
        ''' delegate.
        ''' </summary>
        Private IsWebServiceOnlineOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GenerateActivationKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GenerateActivationKeyV2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private GenerateActivationKeyV3OperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegisterActivationKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetActivationKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This flag is False only when the constructor itself turned on default credentials for a
        ''' localhost service on a port of 1024 or higher. Once the caller sets
        ''' UseDefaultCredentials, or the initial URL is not such a local service, the Url setter
        ''' never changes credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from application settings, so moving to another server needs no code
        ''' change.
        ''' </summary>
        Public Sub New()
            ' MyBase.New runs the base constructor first, so the base defaults are in place before
            ' this constructor sets the endpoint and adjusts the credentials.
            MyBase.New
            ' This assignment goes through the shadowed Url setter, not straight to the base
            ' property, so the credential check in that setter runs here too. At this point
            ' useDefaultCredentialsSetExplicitly still holds its default of False.
            Me.Url = My.MySettings.Default.HealthOutcomesScoring3_QMRemote_ScoringKeyService
            ' A local development service gets the current Windows credentials automatically. The
            ' flag stays False so that a later switch to a remote URL can withdraw them again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed UseDefaultCredentials setter, which sets
                ' useDefaultCredentialsSetExplicitly to True as a side effect. That is why the
                ' reset on the next line must come after this one. With the two lines swapped, the
                ' flag would end up True and the Url setter could never withdraw these
                ' credentials.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote start URL, credentials are left at the base default and are treated
                ' as settled.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This is Shadows, not Overrides. Setting Url through a reference typed as
        ''' SoapHttpClientProtocol bypasses the credential check below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' This reads the base value directly. The shadowing adds behaviour only to the
                ' setter.
                Return MyBase.Url
            End Get
            Set
                ' All three tests must hold: the current base URL is local, the credentials were
                ' switched on by the constructor and not by a caller, and the new value is not
                ' local. Example: built with localhost on port 8080 and then set to a remote host,
                ' so default credentials are dropped. Going from localhost:8080 to localhost:9090
                ' keeps them, and a remote-to-local change never turns them on. Because AndAlso
                ' short-circuits, value is parsed only when the first two tests pass.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property instead of Me.UseDefaultCredentials. The
                    ' shadowed setter would set the flag to True and record this automatic
                    ' withdrawal as if a caller had chosen it.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is stored only after the check, because the check compares the
                ' previous base URL with the incoming value. Assigning first would make both sides
                ' the same URL, and the withdrawal condition could never be true.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is also Shadows. A set made through a base-typed reference does not update the
        ''' explicit-set flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' This is a plain pass-through. Reading the property never touches
                ' useDefaultCredentialsSetExplicitly.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is written first and then the flag. Both happen on every set,
                ' even when the new value equals the current one.
                MyBase.UseDefaultCredentials = value
                ' Any explicit assignment, even to False, pins the value so the Url setter leaves
                ' it alone from then on.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event is raised only from its private On...OperationCompleted callback
        ''' after the matching Async call finishes. The synchronous methods never raise these
        ''' events. The handler check happens at completion time, so a handler attached after the
        ''' call starts still runs if it is attached before the call completes.
        ''' </summary>
        Public Event IsWebServiceOnlineCompleted As IsWebServiceOnlineCompletedEventHandler
        
        ''' <summary>
        ''' Its handler gets the key string through GenerateActivationKeyCompletedEventArgs.Result.
        ''' That property throws instead of returning when the call failed or was cancelled.
        ''' </summary>
        Public Event GenerateActivationKeyCompleted As GenerateActivationKeyCompletedEventHandler
        
        ''' <summary>
        ''' This event has the same shape as GenerateActivationKeyCompleted but is raised only for
        ''' GenerateActivationKeyV2Async calls. A V1 or V3 async call never raises it.
        ''' </summary>
        Public Event GenerateActivationKeyV2Completed As GenerateActivationKeyV2CompletedEventHandler
        
        ''' <summary>
        ''' This event is raised only for GenerateActivationKeyV3Async calls. Its Result is the key
        ''' string returned by the V3 operation.
        ''' </summary>
        Public Event GenerateActivationKeyV3Completed As GenerateActivationKeyV3CompletedEventHandler
        
        ''' <summary>
        ''' Result here is a Boolean. When the response carries no value, the conversion gives
        ''' False.
        ''' </summary>
        Public Event RegisterActivationKeyCompleted As RegisterActivationKeyCompletedEventHandler
        
        ''' <summary>
        ''' Result here is a KeyPackage, which can be Nothing just as with the synchronous
        ''' GetActivationKey.
        ''' </summary>
        Public Event GetActivationKeyCompleted As GetActivationKeyCompletedEventHandler
        
        ''' <summary>
        ''' The request uses document/literal wrapped style. The request element is named after the
        ''' operation, and the response's first part becomes results(0).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.draletra.com/api/ScoringKeyService/IsWebServiceOnline", RequestNamespace:="http://www.draletra.com/api/ScoringKeyService", ResponseNamespace:="http://www.draletra.com/api/ScoringKeyService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsWebServiceOnline() As Boolean
            ' New Object(-1) {} is an empty array, because this operation takes no parameters.
            Dim results() As Object = Me.Invoke("IsWebServiceOnline", New Object(-1) {})
            ' With Option Strict Off, CType converts the deserialized value. A transport or SOAP
            ' fault surfaces as an exception from Invoke before this line.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' This convenience overload passes Nothing as userState. The completed event's UserState
        ''' is then Nothing, so several such calls cannot be told apart in the handler.
        ''' </summary>
        Public Overloads Sub IsWebServiceOnlineAsync()
            ' Every public Async overload funnels into the userState overload, so the delegate
            ' setup and InvokeAsync call exist only once per operation.
            Me.IsWebServiceOnlineAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' userState identifies this call for CancelAsync and comes back in the event args. The
        ''' base class rejects a non-Nothing userState that is already held by a pending call.
        ''' </summary>
        Public Overloads Sub IsWebServiceOnlineAsync(ByVal userState As Object)
            ' The callback delegate is created lazily and the check is not synchronized. Two
            ' threads arriving here together can each assign a delegate, but both point at the
            ' same method, so either one works.
            If (Me.IsWebServiceOnlineOperationCompleted Is Nothing) Then
                ' The delegate targets a private instance method, so completion always runs on
                ' this proxy and raises this instance's event.
                Me.IsWebServiceOnlineOperationCompleted = AddressOf Me.OnIsWebServiceOnlineOperationCompleted
            End If
            ' InvokeAsync finds the operation by this name string. The string must equal the name
            ' of the synchronous IsWebServiceOnline method, because that method's SOAP attribute
            ' describes the request even when only the async form is used. Renaming that method
            ' without changing the string breaks both forms.
            Me.InvokeAsync("IsWebServiceOnline", New Object(-1) {}, Me.IsWebServiceOnlineOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs once per completed call. arg carries the original call's results array, error,
        ''' cancel flag and userState.
        ''' </summary>
        Private Sub OnIsWebServiceOnlineOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the result is discarded. That includes any error, so a
            ' failed async call goes unnoticed.
            If (Not (Me.IsWebServiceOnlineCompletedEvent) Is Nothing) Then
                ' InvokeAsync always passes InvokeCompletedEventArgs to this callback, so the cast
                ' does not fail for calls started here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Under the event-based async pattern, the event is raised through the
                ' synchronization context captured when the call started. A call made from the UI
                ' thread therefore completes on the UI thread.
                RaiseEvent IsWebServiceOnlineCompleted(Me, New IsWebServiceOnlineCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' With wrapped literal style, each parameter becomes a child element named after the
        ''' parameter, in signature order. Renaming a parameter therefore changes the element name
        ''' sent to the service, not just local code. No range or null checks happen here: negative
        ''' credit counts and Nothing strings go to the serializer as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.draletra.com/api/ScoringKeyService/GenerateActivationKey", RequestNamespace:="http://www.draletra.com/api/ScoringKeyService", ResponseNamespace:="http://www.draletra.com/api/ScoringKeyService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GenerateActivationKey(ByVal authToken As String, ByVal productID As String, ByVal productName As String, ByVal customerID As String, ByVal customerName As String, ByVal SF8Credits As Integer, ByVal SF8MDE As Boolean, ByVal SF10R1Credits As Integer, ByVal SF12v1Credits As Integer, ByVal SF12v1MDE As Boolean, ByVal SF12v1UtilityIndex As Boolean, ByVal SF12v2Credits As Integer, ByVal SF12v2MDE As Boolean, ByVal SF12v2UtilityIndex As Boolean, ByVal SF36v1Credits As Integer, ByVal SF36v1MDE As Boolean, ByVal SF36v1UtilityIndex As Boolean, ByVal SF36v1RCI As Boolean, ByVal SF36v2Credits As Integer, ByVal SF36v2MDE As Boolean, ByVal SF36v2UtilityIndex As Boolean, ByVal SF36v2RCI As Boolean, ByVal MedicalExpenditureCredits As Integer, ByVal MHEnhancedCredits As Integer, ByVal PIQ6Credits As Integer, ByVal ACTCredits As Integer, ByVal HIT6Credits As Integer) As String
            ' Invoke matches this array to the method's parameters by position, so its order must
            ' follow the signature exactly. This operation sends 27 values: five identity strings,
            ' then per-survey credits and feature flags, then five other credit counts.
            Dim results() As Object = Me.Invoke("GenerateActivationKey", New Object() {authToken, productID, productName, customerID, customerName, SF8Credits, SF8MDE, SF10R1Credits, SF12v1Credits, SF12v1MDE, SF12v1UtilityIndex, SF12v2Credits, SF12v2MDE, SF12v2UtilityIndex, SF36v1Credits, SF36v1MDE, SF36v1UtilityIndex, SF36v1RCI, SF36v2Credits, SF36v2MDE, SF36v2UtilityIndex, SF36v2RCI, MedicalExpenditureCredits, MHEnhancedCredits, PIQ6Credits, ACTCredits, HIT6Credits})
            ' The result is Nothing if the response carries no key value.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This forwards every argument to the overload below, with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GenerateActivationKeyAsync(ByVal authToken As String, ByVal productID As String, ByVal productName As String, ByVal customerID As String, ByVal customerName As String, ByVal SF8Credits As Integer, ByVal SF8MDE As Boolean, ByVal SF10R1Credits As Integer, ByVal SF12v1Credits As Integer, ByVal SF12v1MDE As Boolean, ByVal SF12v1UtilityIndex As Boolean, ByVal SF12v2Credits As Integer, ByVal SF12v2MDE As Boolean, ByVal SF12v2UtilityIndex As Boolean, ByVal SF36v1Credits As Integer, ByVal SF36v1MDE As Boolean, ByVal SF36v1UtilityIndex As Boolean, ByVal SF36v1RCI As Boolean, ByVal SF36v2Credits As Integer, ByVal SF36v2MDE As Boolean, ByVal SF36v2UtilityIndex As Boolean, ByVal SF36v2RCI As Boolean, ByVal MedicalExpenditureCredits As Integer, ByVal MHEnhancedCredits As Integer, ByVal PIQ6Credits As Integer, ByVal ACTCredits As Integer, ByVal HIT6Credits As Integer)
            ' The argument order must match the overload that takes userState. Swapping two values
            ' of the same type, such as two Integer credit counts or two Boolean flags, still
            ' compiles but sends each value under the other's element name.
            Me.GenerateActivationKeyAsync(authToken, productID, productName, customerID, customerName, SF8Credits, SF8MDE, SF10R1Credits, SF12v1Credits, SF12v1MDE, SF12v1UtilityIndex, SF12v2Credits, SF12v2MDE, SF12v2UtilityIndex, SF36v1Credits, SF36v1MDE, SF36v1UtilityIndex, SF36v1RCI, SF36v2Credits, SF36v2MDE, SF36v2UtilityIndex, SF36v2RCI, MedicalExpenditureCredits, MHEnhancedCredits, PIQ6Credits, ACTCredits, HIT6Credits, Nothing)
        End Sub
        
        Public Overloads Sub GenerateActivationKeyAsync(ByVal authToken As String, ByVal productID As String, ByVal productName As String, ByVal customerID As String, ByVal customerName As String, ByVal SF8Credits As Integer, ByVal SF8MDE As Boolean, ByVal SF10R1Credits As Integer, ByVal SF12v1Credits As Integer, ByVal SF12v1MDE As Boolean, ByVal SF12v1UtilityIndex As Boolean, ByVal SF12v2Credits As Integer, ByVal SF12v2MDE As Boolean, ByVal SF12v2UtilityIndex As Boolean, ByVal SF36v1Credits As Integer, ByVal SF36v1MDE As Boolean, ByVal SF36v1UtilityIndex As Boolean, ByVal SF36v1RCI As Boolean, ByVal SF36v2Credits As Integer, ByVal SF36v2MDE As Boolean, ByVal SF36v2UtilityIndex As Boolean, ByVal SF36v2RCI As Boolean, ByVal MedicalExpenditureCredits As Integer, ByVal MHEnhancedCredits As Integer, ByVal PIQ6Credits As Integer, ByVal ACTCredits As Integer, ByVal HIT6Credits As Integer, ByVal userState As Object)
            ' This is the same one-time delegate setup as in IsWebServiceOnlineAsync, but it uses
            ' this operation's own field.
            If (Me.GenerateActivationKeyOperationCompleted Is Nothing) Then
                Me.GenerateActivationKeyOperationCompleted = AddressOf Me.OnGenerateActivationKeyOperationCompleted
            End If
            ' This array must stay identical in order and content to the one in the synchronous
            ' GenerateActivationKey. Both are matched to the same parameter list.
            Me.InvokeAsync("GenerateActivationKey", New Object() {authToken, productID, productName, customerID, customerName, SF8Credits, SF8MDE, SF10R1Credits, SF12v1Credits, SF12v1MDE, SF12v1UtilityIndex, SF12v2Credits, SF12v2MDE, SF12v2UtilityIndex, SF36v1Credits, SF36v1MDE, SF36v1UtilityIndex, SF36v1RCI, SF36v2Credits, SF36v2MDE, SF36v2UtilityIndex, SF36v2RCI, MedicalExpenditureCredits, MHEnhancedCredits, PIQ6Credits, ACTCredits, HIT6Credits}, Me.GenerateActivationKeyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This bridges the base class's completion callback to the public
        ''' GenerateActivationKeyCompleted event. It uses the same handler check as the
        ''' IsWebServiceOnline callback.
        ''' </summary>
        Private Sub OnGenerateActivationKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GenerateActivationKeyCompletedEvent) Is Nothing) Then
                ' This cast holds for every call started through GenerateActivationKeyAsync,
                ' because InvokeAsync supplies the arguments.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The results array is passed on whole, and the event args read only its first
                ' element. Error, Cancelled and UserState are copied from the base arguments
                ' without change.
                RaiseEvent GenerateActivationKeyCompleted(Me, New GenerateActivationKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' V2 is a separate SOAP operation with its own action URI, not an overload of
        ''' GenerateActivationKey. The service must offer GenerateActivationKeyV2 for this call to
        ''' succeed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.draletra.com/api/ScoringKeyService/GenerateActivationKeyV2", RequestNamespace:="http://www.draletra.com/api/ScoringKeyService", ResponseNamespace:="http://www.draletra.com/api/ScoringKeyService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GenerateActivationKeyV2(ByVal authToken As String, ByVal productID As String, ByVal productName As String, ByVal customerID As String, ByVal customerName As String, ByVal SF8Credits As Integer, ByVal SF8MDE As Boolean, ByVal SF8DQEReport As Boolean, ByVal SF10R1Credits As Integer, ByVal SF12v1Credits As Integer, ByVal SF12v1MDE As Boolean, ByVal SF12v1UtilityIndex As Boolean, ByVal SF12v1DQEReport As Boolean, ByVal SF12v2Credits As Integer, ByVal SF12v2MDE As Boolean, ByVal SF12v2UtilityIndex As Boolean, ByVal SF12v2DQEReport As Boolean, ByVal SF36v1Credits As Integer, ByVal SF36v1MDE As Boolean, ByVal SF36v1UtilityIndex As Boolean, ByVal SF36v1RCI As Boolean, ByVal SF36v1DQEReport As Boolean, ByVal SF36v2Credits As Integer, ByVal SF36v2MDE As Boolean, ByVal SF36v2UtilityIndex As Boolean, ByVal SF36v2RCI As Boolean, ByVal SF36v2DQEReport As Boolean, ByVal MedicalExpenditureCredits As Integer, ByVal MHEnhancedCredits As Integer, ByVal PIQ6Credits As Integer, ByVal ACTCredits As Integer, ByVal HIT6Credits As Integer, ByVal RIS6Credits As Integer, ByVal MOSSleep6Credits As Integer, ByVal MOSSleep6MDE As Boolean, ByVal MOSSleep12Credits As Integer, ByVal MOSSleep12MDE As Boolean, ByVal MOSSleep6Revised2010Credits As Integer, ByVal MOSSleep6Revised2010MDE As Boolean, ByVal MOSSleep12Revised2010Credits As Integer, ByVal MOSSleep12Revised2010MDE As Boolean) As String
            ' The V2 request has 41 values. It adds a DQEReport flag after each SF8, SF12 and SF36
            ' block, and after HIT6Credits it adds RIS6 and four MOS Sleep credit/MDE pairs.
            ' Inserting or reordering a value silently shifts every later argument.
            Dim results() As Object = Me.Invoke("GenerateActivationKeyV2", New Object() {authToken, productID, productName, customerID, customerName, SF8Credits, SF8MDE, SF8DQEReport, SF10R1Credits, SF12v1Credits, SF12v1MDE, SF12v1UtilityIndex, SF12v1DQEReport, SF12v2Credits, SF12v2MDE, SF12v2UtilityIndex, SF12v2DQEReport, SF36v1Credits, SF36v1MDE, SF36v1UtilityIndex, SF36v1RCI, SF36v1DQEReport, SF36v2Credits, SF36v2MDE, SF36v2UtilityIndex, SF36v2RCI, SF36v2DQEReport, MedicalExpenditureCredits, MHEnhancedCredits, PIQ6Credits, ACTCredits, HIT6Credits, RIS6Credits, MOSSleep6Credits, MOSSleep6MDE, MOSSleep12Credits, MOSSleep12MDE, MOSSleep6Revised2010Credits, MOSSleep6Revised2010MDE, MOSSleep12Revised2010Credits, MOSSleep12Revised2010MDE})
            ' The caller gets only the key string. Any failure reason reaches the caller as an
            ' exception from Invoke, not as a return value.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This forwards all 41 values with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GenerateActivationKeyV2Async(ByVal authToken As String, ByVal productID As String, ByVal productName As String, ByVal customerID As String, ByVal customerName As String, ByVal SF8Credits As Integer, ByVal SF8MDE As Boolean, ByVal SF8DQEReport As Boolean, ByVal SF10R1Credits As Integer, ByVal SF12v1Credits As Integer, ByVal SF12v1MDE As Boolean, ByVal SF12v1UtilityIndex As Boolean, ByVal SF12v1DQEReport As Boolean, ByVal SF12v2Credits As Integer, ByVal SF12v2MDE As Boolean, ByVal SF12v2UtilityIndex As Boolean, ByVal SF12v2DQEReport As Boolean, ByVal SF36v1Credits As Integer, ByVal SF36v1MDE As Boolean, ByVal SF36v1UtilityIndex As Boolean, ByVal SF36v1RCI As Boolean, ByVal SF36v1DQEReport As Boolean, ByVal SF36v2Credits As Integer, ByVal SF36v2MDE As Boolean, ByVal SF36v2UtilityIndex As Boolean, ByVal SF36v2RCI As Boolean, ByVal SF36v2DQEReport As Boolean, ByVal MedicalExpenditureCredits As Integer, ByVal MHEnhancedCredits As Integer, ByVal PIQ6Credits As Integer, ByVal ACTCredits As Integer, ByVal HIT6Credits As Integer, ByVal RIS6Credits As Integer, ByVal MOSSleep6Credits As Integer, ByVal MOSSleep6MDE As Boolean, ByVal MOSSleep12Credits As Integer, ByVal MOSSleep12MDE As Boolean, ByVal MOSSleep6Revised2010Credits As Integer, ByVal MOSSleep6Revised2010MDE As Boolean, ByVal MOSSleep12Revised2010Credits As Integer, ByVal MOSSleep12Revised2010MDE As Boolean)
            ' As with the V1 forwarder, a swap between two same-typed arguments here compiles but
            ' sends the wrong values.
            Me.GenerateActivationKeyV2Async(authToken, productID, productName, customerID, customerName, SF8Credits, SF8MDE, SF8DQEReport, SF10R1Credits, SF12v1Credits, SF12v1MDE, SF12v1UtilityIndex, SF12v1DQEReport, SF12v2Credits, SF12v2MDE, SF12v2UtilityIndex, SF12v2DQEReport, SF36v1Credits, SF36v1MDE, SF36v1UtilityIndex, SF36v1RCI, SF36v1DQEReport, SF36v2Credits, SF36v2MDE, SF36v2UtilityIndex, SF36v2RCI, SF36v2DQEReport, MedicalExpenditureCredits, MHEnhancedCredits, PIQ6Credits, ACTCredits, HIT6Credits, RIS6Credits, MOSSleep6Credits, MOSSleep6MDE, MOSSleep12Credits, MOSSleep12MDE, MOSSleep6Revised2010Credits, MOSSleep6Revised2010MDE, MOSSleep12Revised2010Credits, MOSSleep12Revised2010MDE, Nothing)
        End Sub
        
        ''' <summary>
        ''' This overload takes 42 parameters: the 41 request values plus userState, which is not
        ''' sent to the service.
        ''' </summary>
        Public Overloads Sub GenerateActivationKeyV2Async(ByVal authToken As String, ByVal productID As String, ByVal productName As String, ByVal customerID As String, ByVal customerName As String, ByVal SF8Credits As Integer, ByVal SF8MDE As Boolean, ByVal SF8DQEReport As Boolean, ByVal SF10R1Credits As Integer, ByVal SF12v1Credits As Integer, ByVal SF12v1MDE As Boolean, ByVal SF12v1UtilityIndex As Boolean, ByVal SF12v1DQEReport As Boolean, ByVal SF12v2Credits As Integer, ByVal SF12v2MDE As Boolean, ByVal SF12v2UtilityIndex As Boolean, ByVal SF12v2DQEReport As Boolean, ByVal SF36v1Credits As Integer, ByVal SF36v1MDE As Boolean, ByVal SF36v1UtilityIndex As Boolean, ByVal SF36v1RCI As Boolean, ByVal SF36v1DQEReport As Boolean, ByVal SF36v2Credits As Integer, ByVal SF36v2MDE As Boolean, ByVal SF36v2UtilityIndex As Boolean, ByVal SF36v2RCI As Boolean, ByVal SF36v2DQEReport As Boolean, ByVal MedicalExpenditureCredits As Integer, ByVal MHEnhancedCredits As Integer, ByVal PIQ6Credits As Integer, ByVal ACTCredits As Integer, ByVal HIT6Credits As Integer, ByVal RIS6Credits As Integer, ByVal MOSSleep6Credits As Integer, ByVal MOSSleep6MDE As Boolean, ByVal MOSSleep12Credits As Integer, ByVal MOSSleep12MDE As Boolean, ByVal MOSSleep6Revised2010Credits As Integer, ByVal MOSSleep6Revised2010MDE As Boolean, ByVal MOSSleep12Revised2010Credits As Integer, ByVal MOSSleep12Revised2010MDE As Boolean, ByVal userState As Object)
            ' This is the lazy, per-operation delegate creation, shared by every V2 async call on
            ' this instance.
            If (Me.GenerateActivationKeyV2OperationCompleted Is Nothing) Then
                Me.GenerateActivationKeyV2OperationCompleted = AddressOf Me.OnGenerateActivationKeyV2OperationCompleted
            End If
            ' This must mirror the array in GenerateActivationKeyV2 one for one.
            Me.InvokeAsync("GenerateActivationKeyV2", New Object() {authToken, productID, productName, customerID, customerName, SF8Credits, SF8MDE, SF8DQEReport, SF10R1Credits, SF12v1Credits, SF12v1MDE, SF12v1UtilityIndex, SF12v1DQEReport, SF12v2Credits, SF12v2MDE, SF12v2UtilityIndex, SF12v2DQEReport, SF36v1Credits, SF36v1MDE, SF36v1UtilityIndex, SF36v1RCI, SF36v1DQEReport, SF36v2Credits, SF36v2MDE, SF36v2UtilityIndex, SF36v2RCI, SF36v2DQEReport, MedicalExpenditureCredits, MHEnhancedCredits, PIQ6Credits, ACTCredits, HIT6Credits, RIS6Credits, MOSSleep6Credits, MOSSleep6MDE, MOSSleep12Credits, MOSSleep12MDE, MOSSleep6Revised2010Credits, MOSSleep6Revised2010MDE, MOSSleep12Revised2010Credits, MOSSleep12Revised2010MDE}, Me.GenerateActivationKeyV2OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This callback serves only V2 completions and raises only
        ''' GenerateActivationKeyV2Completed.
        ''' </summary>
        Private Sub OnGenerateActivationKeyV2OperationCompleted(ByVal arg As Object)
            If (Not (Me.GenerateActivationKeyV2CompletedEvent) Is Nothing) Then
                ' The cast relies on InvokeAsync passing InvokeCompletedEventArgs, as in the other
                ' callbacks.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only element 0 of Results is read later, by
                ' GenerateActivationKeyV2CompletedEventArgs.Result.
                RaiseEvent GenerateActivationKeyV2Completed(Me, New GenerateActivationKeyV2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' V3 adds eight Boolean benchmark flags after the MOS Sleep pairs. All eight are Boolean,
        ''' so a misordered flag is not caught when compiling and simply turns on a different
        ''' benchmark in the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.draletra.com/api/ScoringKeyService/GenerateActivationKeyV3", RequestNamespace:="http://www.draletra.com/api/ScoringKeyService", ResponseNamespace:="http://www.draletra.com/api/ScoringKeyService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GenerateActivationKeyV3(ByVal authToken As String, ByVal productID As String, ByVal productName As String, ByVal customerID As String, ByVal customerName As String, ByVal SF8Credits As Integer, ByVal SF8MDE As Boolean, ByVal SF8DQEReport As Boolean, ByVal SF10R1Credits As Integer, ByVal SF12v1Credits As Integer, ByVal SF12v1MDE As Boolean, ByVal SF12v1UtilityIndex As Boolean, ByVal SF12v1DQEReport As Boolean, ByVal SF12v2Credits As Integer, ByVal SF12v2MDE As Boolean, ByVal SF12v2UtilityIndex As Boolean, ByVal SF12v2DQEReport As Boolean, ByVal SF36v1Credits As Integer, ByVal SF36v1MDE As Boolean, ByVal SF36v1UtilityIndex As Boolean, ByVal SF36v1RCI As Boolean, ByVal SF36v1DQEReport As Boolean, ByVal SF36v2Credits As Integer, ByVal SF36v2MDE As Boolean, ByVal SF36v2UtilityIndex As Boolean, ByVal SF36v2RCI As Boolean, ByVal SF36v2DQEReport As Boolean, ByVal MedicalExpenditureCredits As Integer, ByVal MHEnhancedCredits As Integer, ByVal PIQ6Credits As Integer, ByVal ACTCredits As Integer, ByVal HIT6Credits As Integer, ByVal RIS6Credits As Integer, ByVal MOSSleep6Credits As Integer, ByVal MOSSleep6MDE As Boolean, ByVal MOSSleep12Credits As Integer, ByVal MOSSleep12MDE As Boolean, ByVal MOSSleep6Revised2010Credits As Integer, ByVal MOSSleep6Revised2010MDE As Boolean, ByVal MOSSleep12Revised2010Credits As Integer, ByVal MOSSleep12Revised2010MDE As Boolean, ByVal AnxietyAllBenchmarks As Boolean, ByVal ArthritisBenchmarks As Boolean, ByVal AsthmaBenchmarks As Boolean, ByVal CardioBenchmarks As Boolean, ByVal COPDBenchmarks As Boolean, ByVal DepressionBenchmarks As Boolean, ByVal DiabetesBenchmarks As Boolean, ByVal MigraineBenchmarks As Boolean) As String
            ' The V3 request has 49 values: the 41 from V2 followed by eight benchmark flags, in
            ' the order of the signature.
            Dim results() As Object = Me.Invoke("GenerateActivationKeyV3", New Object() {authToken, productID, productName, customerID, customerName, SF8Credits, SF8MDE, SF8DQEReport, SF10R1Credits, SF12v1Credits, SF12v1MDE, SF12v1UtilityIndex, SF12v1DQEReport, SF12v2Credits, SF12v2MDE, SF12v2UtilityIndex, SF12v2DQEReport, SF36v1Credits, SF36v1MDE, SF36v1UtilityIndex, SF36v1RCI, SF36v1DQEReport, SF36v2Credits, SF36v2MDE, SF36v2UtilityIndex, SF36v2RCI, SF36v2DQEReport, MedicalExpenditureCredits, MHEnhancedCredits, PIQ6Credits, ACTCredits, HIT6Credits, RIS6Credits, MOSSleep6Credits, MOSSleep6MDE, MOSSleep12Credits, MOSSleep12MDE, MOSSleep6Revised2010Credits, MOSSleep6Revised2010MDE, MOSSleep12Revised2010Credits, MOSSleep12Revised2010MDE, AnxietyAllBenchmarks, ArthritisBenchmarks, AsthmaBenchmarks, CardioBenchmarks, COPDBenchmarks, DepressionBenchmarks, DiabetesBenchmarks, MigraineBenchmarks})
            ' As in V2, only the key string comes back, and a fault arrives as an exception from
            ' Invoke.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This forwards all 49 values with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GenerateActivationKeyV3Async(ByVal authToken As String, ByVal productID As String, ByVal productName As String, ByVal customerID As String, ByVal customerName As String, ByVal SF8Credits As Integer, ByVal SF8MDE As Boolean, ByVal SF8DQEReport As Boolean, ByVal SF10R1Credits As Integer, ByVal SF12v1Credits As Integer, ByVal SF12v1MDE As Boolean, ByVal SF12v1UtilityIndex As Boolean, ByVal SF12v1DQEReport As Boolean, ByVal SF12v2Credits As Integer, ByVal SF12v2MDE As Boolean, ByVal SF12v2UtilityIndex As Boolean, ByVal SF12v2DQEReport As Boolean, ByVal SF36v1Credits As Integer, ByVal SF36v1MDE As Boolean, ByVal SF36v1UtilityIndex As Boolean, ByVal SF36v1RCI As Boolean, ByVal SF36v1DQEReport As Boolean, ByVal SF36v2Credits As Integer, ByVal SF36v2MDE As Boolean, ByVal SF36v2UtilityIndex As Boolean, ByVal SF36v2RCI As Boolean, ByVal SF36v2DQEReport As Boolean, ByVal MedicalExpenditureCredits As Integer, ByVal MHEnhancedCredits As Integer, ByVal PIQ6Credits As Integer, ByVal ACTCredits As Integer, ByVal HIT6Credits As Integer, ByVal RIS6Credits As Integer, ByVal MOSSleep6Credits As Integer, ByVal MOSSleep6MDE As Boolean, ByVal MOSSleep12Credits As Integer, ByVal MOSSleep12MDE As Boolean, ByVal MOSSleep6Revised2010Credits As Integer, ByVal MOSSleep6Revised2010MDE As Boolean, ByVal MOSSleep12Revised2010Credits As Integer, ByVal MOSSleep12Revised2010MDE As Boolean, ByVal AnxietyAllBenchmarks As Boolean, ByVal ArthritisBenchmarks As Boolean, ByVal AsthmaBenchmarks As Boolean, ByVal CardioBenchmarks As Boolean, ByVal COPDBenchmarks As Boolean, ByVal DepressionBenchmarks As Boolean, ByVal DiabetesBenchmarks As Boolean, ByVal MigraineBenchmarks As Boolean)
            ' The argument list must line up position by position with the 50-parameter overload
            ' below.
            Me.GenerateActivationKeyV3Async(authToken, productID, productName, customerID, customerName, SF8Credits, SF8MDE, SF8DQEReport, SF10R1Credits, SF12v1Credits, SF12v1MDE, SF12v1UtilityIndex, SF12v1DQEReport, SF12v2Credits, SF12v2MDE, SF12v2UtilityIndex, SF12v2DQEReport, SF36v1Credits, SF36v1MDE, SF36v1UtilityIndex, SF36v1RCI, SF36v1DQEReport, SF36v2Credits, SF36v2MDE, SF36v2UtilityIndex, SF36v2RCI, SF36v2DQEReport, MedicalExpenditureCredits, MHEnhancedCredits, PIQ6Credits, ACTCredits, HIT6Credits, RIS6Credits, MOSSleep6Credits, MOSSleep6MDE, MOSSleep12Credits, MOSSleep12MDE, MOSSleep6Revised2010Credits, MOSSleep6Revised2010MDE, MOSSleep12Revised2010Credits, MOSSleep12Revised2010MDE, AnxietyAllBenchmarks, ArthritisBenchmarks, AsthmaBenchmarks, CardioBenchmarks, COPDBenchmarks, DepressionBenchmarks, DiabetesBenchmarks, MigraineBenchmarks, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is the fiftieth parameter. It is used only for tracking and cancellation and
        ''' is never part of the request.
        ''' </summary>
        Public Overloads Sub GenerateActivationKeyV3Async(ByVal authToken As String, ByVal productID As String, ByVal productName As String, ByVal customerID As String, ByVal customerName As String, ByVal SF8Credits As Integer, ByVal SF8MDE As Boolean, ByVal SF8DQEReport As Boolean, ByVal SF10R1Credits As Integer, ByVal SF12v1Credits As Integer, ByVal SF12v1MDE As Boolean, ByVal SF12v1UtilityIndex As Boolean, ByVal SF12v1DQEReport As Boolean, ByVal SF12v2Credits As Integer, ByVal SF12v2MDE As Boolean, ByVal SF12v2UtilityIndex As Boolean, ByVal SF12v2DQEReport As Boolean, ByVal SF36v1Credits As Integer, ByVal SF36v1MDE As Boolean, ByVal SF36v1UtilityIndex As Boolean, ByVal SF36v1RCI As Boolean, ByVal SF36v1DQEReport As Boolean, ByVal SF36v2Credits As Integer, ByVal SF36v2MDE As Boolean, ByVal SF36v2UtilityIndex As Boolean, ByVal SF36v2RCI As Boolean, ByVal SF36v2DQEReport As Boolean, ByVal MedicalExpenditureCredits As Integer, ByVal MHEnhancedCredits As Integer, ByVal PIQ6Credits As Integer, ByVal ACTCredits As Integer, ByVal HIT6Credits As Integer, ByVal RIS6Credits As Integer, ByVal MOSSleep6Credits As Integer, ByVal MOSSleep6MDE As Boolean, ByVal MOSSleep12Credits As Integer, ByVal MOSSleep12MDE As Boolean, ByVal MOSSleep6Revised2010Credits As Integer, ByVal MOSSleep6Revised2010MDE As Boolean, ByVal MOSSleep12Revised2010Credits As Integer, ByVal MOSSleep12Revised2010MDE As Boolean, ByVal AnxietyAllBenchmarks As Boolean, ByVal ArthritisBenchmarks As Boolean, ByVal AsthmaBenchmarks As Boolean, ByVal CardioBenchmarks As Boolean, ByVal COPDBenchmarks As Boolean, ByVal DepressionBenchmarks As Boolean, ByVal DiabetesBenchmarks As Boolean, ByVal MigraineBenchmarks As Boolean, ByVal userState As Object)
            ' This uses the same lazy delegate pattern, with the V3-specific field.
            If (Me.GenerateActivationKeyV3OperationCompleted Is Nothing) Then
                Me.GenerateActivationKeyV3OperationCompleted = AddressOf Me.OnGenerateActivationKeyV3OperationCompleted
            End If
            ' This must mirror the array in GenerateActivationKeyV3 one for one.
            Me.InvokeAsync("GenerateActivationKeyV3", New Object() {authToken, productID, productName, customerID, customerName, SF8Credits, SF8MDE, SF8DQEReport, SF10R1Credits, SF12v1Credits, SF12v1MDE, SF12v1UtilityIndex, SF12v1DQEReport, SF12v2Credits, SF12v2MDE, SF12v2UtilityIndex, SF12v2DQEReport, SF36v1Credits, SF36v1MDE, SF36v1UtilityIndex, SF36v1RCI, SF36v1DQEReport, SF36v2Credits, SF36v2MDE, SF36v2UtilityIndex, SF36v2RCI, SF36v2DQEReport, MedicalExpenditureCredits, MHEnhancedCredits, PIQ6Credits, ACTCredits, HIT6Credits, RIS6Credits, MOSSleep6Credits, MOSSleep6MDE, MOSSleep12Credits, MOSSleep12MDE, MOSSleep6Revised2010Credits, MOSSleep6Revised2010MDE, MOSSleep12Revised2010Credits, MOSSleep12Revised2010MDE, AnxietyAllBenchmarks, ArthritisBenchmarks, AsthmaBenchmarks, CardioBenchmarks, COPDBenchmarks, DepressionBenchmarks, DiabetesBenchmarks, MigraineBenchmarks}, Me.GenerateActivationKeyV3OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This callback is for V3 completions only and raises GenerateActivationKeyV3Completed
        ''' when a handler is attached.
        ''' </summary>
        Private Sub OnGenerateActivationKeyV3OperationCompleted(ByVal arg As Object)
            If (Not (Me.GenerateActivationKeyV3CompletedEvent) Is Nothing) Then
                ' The cast relies on InvokeAsync supplying InvokeCompletedEventArgs to this
                ' callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args keep the results array, and their Result reads element 0 as the
                ' key string.
                RaiseEvent GenerateActivationKeyV3Completed(Me, New GenerateActivationKeyV3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RegisterActivationKey sends one string and receives a Boolean. The service's reason for
        ''' returning False is not carried back to the caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.draletra.com/api/ScoringKeyService/RegisterActivationKey", RequestNamespace:="http://www.draletra.com/api/ScoringKeyService", ResponseNamespace:="http://www.draletra.com/api/ScoringKeyService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterActivationKey(ByVal activationKey As String) As Boolean
            ' The key string is sent unchanged. Any check on an empty or Nothing key happens on
            ' the service side, not here.
            Dim results() As Object = Me.Invoke("RegisterActivationKey", New Object() {activationKey})
            ' Converting a missing value to Boolean gives False, so an empty response reads the
            ' same as a refusal.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' This forwards with Nothing as userState, so the completed event cannot identify which
        ''' key the result belongs to. Pass the key itself as userState if the handler needs it.
        ''' </summary>
        Public Overloads Sub RegisterActivationKeyAsync(ByVal activationKey As String)
            ' This overload sends nothing except the key. userState stays on the client side.
            Me.RegisterActivationKeyAsync(activationKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' The same rule applies as for every async call here: a non-Nothing userState must be
        ''' unique among pending calls.
        ''' </summary>
        Public Overloads Sub RegisterActivationKeyAsync(ByVal activationKey As String, ByVal userState As Object)
            ' The delegate is created once and then reused for every RegisterActivationKeyAsync
            ' call.
            If (Me.RegisterActivationKeyOperationCompleted Is Nothing) Then
                Me.RegisterActivationKeyOperationCompleted = AddressOf Me.OnRegisterActivationKeyOperationCompleted
            End If
            ' The one-element array matches the single activationKey parameter of
            ' RegisterActivationKey.
            Me.InvokeAsync("RegisterActivationKey", New Object() {activationKey}, Me.RegisterActivationKeyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This callback raises RegisterActivationKeyCompleted only when a handler is attached at
        ''' completion.
        ''' </summary>
        Private Sub OnRegisterActivationKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterActivationKeyCompletedEvent) Is Nothing) Then
                ' The cast relies on InvokeAsync passing InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Result on the event args converts element 0 to Boolean after checking for
                ' errors.
                RaiseEvent RegisterActivationKeyCompleted(Me, New RegisterActivationKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' GetActivationKey returns a structured KeyPackage, which XmlSerializer builds from the
        ''' response element using KeyPackage's public read/write properties.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.draletra.com/api/ScoringKeyService/GetActivationKey", RequestNamespace:="http://www.draletra.com/api/ScoringKeyService", ResponseNamespace:="http://www.draletra.com/api/ScoringKeyService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetActivationKey(ByVal activationKey As String) As KeyPackage
            ' The single argument is the key string, sent without change.
            Dim results() As Object = Me.Invoke("GetActivationKey", New Object() {activationKey})
            ' A nil response element yields Nothing, because CType of Nothing to a class type
            ' gives Nothing. Callers must check for it before using the package.
            Return CType(results(0),KeyPackage)
        End Function
        
        ''' <summary>
        ''' This forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetActivationKeyAsync(ByVal activationKey As String)
            ' For the handler to tell results apart, use the overload below with a distinct
            ' userState.
            Me.GetActivationKeyAsync(activationKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' This follows the same async pattern as RegisterActivationKeyAsync, with the same
        ''' single-string request.
        ''' </summary>
        Public Overloads Sub GetActivationKeyAsync(ByVal activationKey As String, ByVal userState As Object)
            ' The delegate is created lazily once per proxy instance.
            If (Me.GetActivationKeyOperationCompleted Is Nothing) Then
                Me.GetActivationKeyOperationCompleted = AddressOf Me.OnGetActivationKeyOperationCompleted
            End If
            ' The operation name string must match the synchronous GetActivationKey method, whose
            ' metadata describes the request.
            Me.InvokeAsync("GetActivationKey", New Object() {activationKey}, Me.GetActivationKeyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This callback raises GetActivationKeyCompleted only when a handler is attached at
        ''' completion.
        ''' </summary>
        Private Sub OnGetActivationKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetActivationKeyCompletedEvent) Is Nothing) Then
                ' The cast relies on InvokeAsync passing InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args later convert element 0 to KeyPackage, which can be Nothing.
                RaiseEvent GetActivationKeyCompleted(Me, New GetActivationKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This only forwards to the base class. The userState must be the same object passed when
        ''' the call was started, or nothing is cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' When a completed event arrives with Cancelled set to True, reading its Result throws
            ' InvalidOperationException instead of returning a value.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' This decides whether a URL points at a local service: the host named localhost, in any
        ''' letter case, and a port of 1024 or more. Only the constructor and the Url setter call
        ''' it.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and the empty-string reference are treated as "not local" instead of being
            ' parsed.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing and the String.Empty reference return here before System.Uri is ever
                ' built.
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string. A bad
            ' setting therefore fails here, in the constructor or the Url setter, before any
            ' request is sent.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Both tests passed: the host name is localhost and the port is 1024 or higher.
                Return true
            End If
            ' Every other parsed URL, including any remote host, counts as not local.
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.draletra.com/api/ScoringKeyService")>  _
    Partial Public Class KeyPackage
        
        ''' <summary>
        ''' This is False when the response omits the Success element, because the serializer leaves
        ''' unset fields at their defaults.
        ''' </summary>
        Private successField As Boolean
        
        ''' <summary>
        ''' This is Nothing when the element is absent. The value is stored as received; this class
        ''' neither decrypts nor checks it.
        ''' </summary>
        Private encryptedKeyField As String
        
        ''' <summary>
        ''' This is Nothing when the response carries no message. Nothing in this class ties it to
        ''' Success.
        ''' </summary>
        Private errorMessageField As String
        
        ''' <summary>
        ''' XmlSerializer needs both a public getter and a public setter to fill a property from the
        ''' response. Without the setter, the value would stay at its default.
        ''' </summary>
        Public Property Success() As Boolean
            Get
                ' This is a plain accessor over successField with no side effects.
                Return Me.successField
            End Get
            Set
                ' Setting this does not touch EncryptedKey or ErrorMessage. The three properties
                ' are independent.
                Me.successField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The XML element name comes from this property name within the KeyPackage type's
        ''' namespace. Renaming the property without an XmlElement attribute stops the value from
        ''' being read.
        ''' </summary>
        Public Property EncryptedKey() As String
            Get
                ' This returns the key string exactly as deserialized.
                Return Me.encryptedKeyField
            End Get
            Set
                ' Any string is accepted, including Nothing.
                Me.encryptedKeyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is also matched to its response element by property name.
        ''' </summary>
        Public Property ErrorMessage() As String
            Get
                ' This returns the message as deserialized, or Nothing.
                Return Me.errorMessageField
            End Get
            Set
                ' The value is not validated or trimmed.
                Me.errorMessageField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' sender is the ScoringKeyService instance that started the call, because each callback raises
    ''' the event with Me.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub IsWebServiceOnlineCompletedEventHandler(ByVal sender As Object, ByVal e As IsWebServiceOnlineCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class IsWebServiceOnlineCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the whole Results array from the call, and only element 0 is read. It may be
        ''' Nothing for a failed call, so Result reads it only after RaiseExceptionIfNecessary
        ''' passes.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly creates these args; in this
        ''' document, OnIsWebServiceOnlineOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps exception, cancelled and userState and exposes them as Error,
            ' Cancelled and UserState.
            MyBase.New(exception, cancelled, userState)
            ' The array reference is stored, not copied.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading Result is the only way to get the value. Check e.Error and e.Cancelled first, or
        ''' be ready for an exception.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                ' This throws InvalidOperationException when Cancelled is True, and
                ' TargetInvocationException wrapping Error when Error is set. So a failed call
                ' never yields a value here.
                Me.RaiseExceptionIfNecessary
                ' A missing value converts to False, as in the synchronous IsWebServiceOnline.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' sender is the proxy instance. e carries the key string or the failure.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub GenerateActivationKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GenerateActivationKeyCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GenerateActivationKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This can be Nothing after a failure and is guarded by RaiseExceptionIfNecessary.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' This is created only by OnGenerateActivationKeyOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' This gives the same key string the synchronous GenerateActivationKey would have
        ''' returned.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' This throws first if the call errored or was cancelled.
                Me.RaiseExceptionIfNecessary
                ' This is Nothing when the response had no key.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' This is raised only for V2 async completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub GenerateActivationKeyV2CompletedEventHandler(ByVal sender As Object, ByVal e As GenerateActivationKeyV2CompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GenerateActivationKeyV2CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the raw results array for the V2 call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' This is created only by OnGenerateActivationKeyV2OperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' This is the V2 key string, or an exception on failure.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' This guard runs before the array is touched.
                Me.RaiseExceptionIfNecessary
                ' This can be Nothing when the response had no key.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' This is raised only for V3 async completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub GenerateActivationKeyV3CompletedEventHandler(ByVal sender As Object, ByVal e As GenerateActivationKeyV3CompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GenerateActivationKeyV3CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the raw results array for the V3 call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' This is created only by OnGenerateActivationKeyV3OperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' This is the V3 key string, or an exception on failure.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' This guard runs before the array is touched.
                Me.RaiseExceptionIfNecessary
                ' This can be Nothing when the response had no key.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' This is raised only for RegisterActivationKeyAsync completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub RegisterActivationKeyCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterActivationKeyCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class RegisterActivationKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the raw results array for the register call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' This is created only by OnRegisterActivationKeyOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' True or False as returned by the service. A missing value reads as False.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                ' This throws on error or cancellation, so False here always means a completed
                ' call that returned False or no value.
                Me.RaiseExceptionIfNecessary
                ' This uses the same Boolean conversion as the synchronous RegisterActivationKey.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' This is raised only for GetActivationKeyAsync completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub GetActivationKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GetActivationKeyCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetActivationKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the raw results array for the get call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' This is created only by OnGetActivationKeyOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The KeyPackage returned here can be Nothing, and Success must still be checked on a
        ''' non-Nothing package.
        ''' </summary>
        Public ReadOnly Property Result() As KeyPackage
            Get
                ' Errors and cancellation surface here as exceptions, separately from any
                ' ErrorMessage inside the package.
                Me.RaiseExceptionIfNecessary
                ' Converting Nothing to KeyPackage gives Nothing, not an exception.
                Return CType(Me.results(0),KeyPackage)
            End Get
        End Property
    End Class
    
End Namespace
