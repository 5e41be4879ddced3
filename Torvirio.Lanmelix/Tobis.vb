' Exposes a remote SOAP web service to .NET callers as a typed client class, with one blocking
' method and one Begin/End pair per remote operation. Every blocking method packs its arguments,
' in declared order, into an Object array and hands it to the inherited Invoke, which serializes
' the request, posts it to Url and returns the deserialized reply. The method's first result is
' then cast to one of three reply types: RequestResult, RequestResultWithXml or
' RequestResultWithId. Begin methods start the same request without blocking, and the matching End
' method, given the IAsyncResult from Begin, waits for and unpacks the reply. The only shared
' state is the inherited protocol settings, chiefly Url, so change these before issuing calls.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Imports System.Xml


''' <summary>
''' DebuggerStepThrough makes the debugger step over every member here. DesignerCategory "code"
''' makes the designer open the file as code. WebServiceBinding names the binding TOBISSoap in the
''' same namespace that each SoapDocumentMethod below uses for its request and response, so all
''' these operations belong to that one binding. The class inherits SoapHttpClientProtocol, which
''' does the HTTP posting, XML serialization and fault handling that the methods rely on.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="TOBISSoap", [Namespace]:="http://Torvirio/TOBIS")>  _
Public Class Tobis
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' The base constructor runs first so the inherited protocol state exists before Url is
    ''' assigned; after that each instance starts pointed at the same fixed endpoint.
    ''' </summary>
    Public Sub New()
        MyBase.New
        ' Each later synchronous and asynchronous call posts to this Url. A caller that needs
        ' another server must set Url after construction and before the first call, because the
        ' value is read at request time.
        Me.Url = "http://localhost/tobis/TOBISWebService.asmx"
    End Sub
    
    ''' <summary>
    ''' The first argument becomes the SOAPAction header. Literal use with Wrapped style makes the
    ''' body one element named SearchIDBlocks in the request namespace, with child elements named
    ''' after the parameters in declared order: idBlocksQuery, then objectClassId, then domainId.
    ''' Renaming a parameter therefore changes the element name sent on the wire.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/SearchIDBlocks", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SearchIDBlocks(ByVal idBlocksQuery As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer) As RequestResultWithXml
        ' Invoke finds this method's serialization metadata by the string name, so the string must
        ' match the method name exactly. The array order must match the parameter order.
        ' idBlocksQuery goes into the body as literal XML, and the two Integers are boxed. A
        ' server fault surfaces as a SoapException thrown from here.
        Dim results() As Object = Me.Invoke("SearchIDBlocks", New Object() {idBlocksQuery, objectClassId, domainId})
        ' Invoke returns the reply value in element 0, followed by any out values, and this
        ' operation has none. CType narrows it to RequestResultWithXml: a Nothing result stays
        ' Nothing, and a reply of another type throws InvalidCastException.
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' This method carries no SOAP attribute of its own. BeginInvoke looks up the SearchIDBlocks
    ''' metadata through the name string, so wire names and order come from the blocking method. It
    ''' returns at once; callback fires when the reply arrives, and asyncState comes back as the
    ''' IAsyncResult's AsyncState.
    ''' </summary>
    Public Function BeginSearchIDBlocks(ByVal idBlocksQuery As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SearchIDBlocks", New Object() {idBlocksQuery, objectClassId, domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Pass only the IAsyncResult returned by BeginSearchIDBlocks on this same instance. EndInvoke
    ''' blocks until the exchange finishes, then rethrows any transport error or fault that happened
    ''' during it.
    ''' </summary>
    Public Function EndSearchIDBlocks(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' The body wraps two parallel arrays: guidArray as a sequence of strings and domainIds as a
    ''' sequence of integers. The client sends both as given and does not check that their lengths
    ''' agree.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/MassRetrieveIDBlocks", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function MassRetrieveIDBlocks(ByVal guidArray() As String, ByVal domainIds() As Integer) As RequestResultWithXml
        ' Arrays are placed into the Object array as single elements, not spread, so the argument
        ' count stays two and matches the parameter list.
        Dim results() As Object = Me.Invoke("MassRetrieveIDBlocks", New Object() {guidArray, domainIds})
        ' The reply is cast the same way as in the single lookups, to RequestResultWithXml.
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' The second parameter is named domainIdArray here. Element names come from
    ''' MassRetrieveIDBlocks, so the wire element is still domainIds whatever this parameter is
    ''' called.
    ''' </summary>
    Public Function BeginMassRetrieveIDBlocks(ByVal guidArray() As String, ByVal domainIdArray() As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("MassRetrieveIDBlocks", New Object() {guidArray, domainIdArray}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' The result has the same shape as the blocking MassRetrieveIDBlocks, and only an IAsyncResult
    ''' from BeginMassRetrieveIDBlocks on this instance is valid here.
    ''' </summary>
    Public Function EndMassRetrieveIDBlocks(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Only two integers are sent, objectClassId first and domainId second. The reply type carries
    ''' XML, unlike the RequestResult operations.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RetrieveIDBlockSpec", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RetrieveIDBlockSpec(ByVal objectClassId As Integer, ByVal domainId As Integer) As RequestResultWithXml
        ' Swapping objectClassId and domainId in this array would still serialize, because both
        ' are Integer, but each value would arrive under the other's element name.
        Dim results() As Object = Me.Invoke("RetrieveIDBlockSpec", New Object() {objectClassId, domainId})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' The asynchronous form of RetrieveIDBlockSpec, with the same two integers in the same order,
    ''' followed by the standard callback and state pair.
    ''' </summary>
    Public Function BeginRetrieveIDBlockSpec(ByVal objectClassId As Integer, ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RetrieveIDBlockSpec", New Object() {objectClassId, domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes the RetrieveIDBlockSpec exchange; the cast matches the blocking method's return
    ''' type.
    ''' </summary>
    Public Function EndRetrieveIDBlockSpec(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' A parameterless operation: the wrapper element sent in the body has no child elements.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/GetAvailableUserRoles", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetAvailableUserRoles() As RequestResultWithXml
        ' New Object(-1) {} is an array with upper bound -1, so it has zero elements. Invoke needs
        ' an array even when there is nothing to send.
        Dim results() As Object = Me.Invoke("GetAvailableUserRoles", New Object(-1) {})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    Public Function BeginGetAvailableUserRoles(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Passes the same empty argument array, so only the callback and state are supplied.
        Return Me.BeginInvoke("GetAvailableUserRoles", New Object(-1) {}, callback, asyncState)
    End Function
    
    Public Function EndGetAvailableUserRoles(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        ' Element 0 is the single returned value, which is always present in a successful reply to
        ' this operation.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Unlike most lookups, this operation's reply is declared as RequestResult, so no XML payload
    ''' type is expected back.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/CleanDB", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CleanDB() As RequestResult
        ' Sends no arguments. It goes to whichever server Url currently names, so check Url before
        ' calling.
        Dim results() As Object = Me.Invoke("CleanDB", New Object(-1) {})
        ' The cast target is RequestResult. Changing it to RequestResultWithXml would not match
        ' what the serializer was built to produce for this method.
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form with an empty argument array; the request is identical to the blocking CleanDB.
    ''' </summary>
    Public Function BeginCleanDB(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("CleanDB", New Object(-1) {}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' EndInvoke rethrows any error from the CleanDB exchange here, not in the callback.
    ''' </summary>
    Public Function EndCleanDB(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Sends domainId and then publicAccessRight; the Boolean is serialized as an XML boolean
    ''' element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/SetPublicAccessRight", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SetPublicAccessRight(ByVal domainId As Integer, ByVal publicAccessRight As Boolean) As RequestResultWithXml
        ' The array order must stay domainId first, since the wrapper element lists children in
        ' parameter order.
        Dim results() As Object = Me.Invoke("SetPublicAccessRight", New Object() {domainId, publicAccessRight})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of SetPublicAccessRight; argument order is the same as in the blocking call.
    ''' </summary>
    Public Function BeginSetPublicAccessRight(ByVal domainId As Integer, ByVal publicAccessRight As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("SetPublicAccessRight", New Object() {domainId, publicAccessRight}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Returns the same RequestResultWithXml that the blocking SetPublicAccessRight returns.
    ''' </summary>
    Public Function EndSetPublicAccessRight(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' The body carries domainName as text, parentDomainId as an integer and publicAccessRight as a
    ''' boolean, in that order.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RegisterDomain", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RegisterDomain(ByVal domainName As String, ByVal parentDomainId As Integer, ByVal publicAccessRight As Boolean) As RequestResultWithXml
        ' Three differently typed values: a mismatch between this order and the parameter list
        ' fails at serialization, not at compile time, because the array is Object.
        Dim results() As Object = Me.Invoke("RegisterDomain", New Object() {domainName, parentDomainId, publicAccessRight})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of RegisterDomain; callback and asyncState follow the three operation arguments.
    ''' </summary>
    Public Function BeginRegisterDomain(ByVal domainName As String, ByVal parentDomainId As Integer, ByVal publicAccessRight As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RegisterDomain", New Object() {domainName, parentDomainId, publicAccessRight}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes RegisterDomain and casts element 0 to RequestResultWithXml.
    ''' </summary>
    Public Function EndRegisterDomain(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Two strings are sent, oldGuid then newGuid. Because both are String, swapping them here
    ''' would not be caught by the serializer.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/ChangeGUID", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ChangeGUID(ByVal oldGuid As String, ByVal newGuid As String) As RequestResult
        ' The argument array order defines which value lands in the oldGuid element and which in
        ' newGuid.
        Dim results() As Object = Me.Invoke("ChangeGUID", New Object() {oldGuid, newGuid})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of ChangeGUID, with the same string order.
    ''' </summary>
    Public Function BeginChangeGUID(ByVal oldGuid As String, ByVal newGuid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ChangeGUID", New Object() {oldGuid, newGuid}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' This reply is a RequestResult without XML, matching the blocking ChangeGUID.
    ''' </summary>
    Public Function EndChangeGUID(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Sends aliasGuid, then activeGuid, both as strings. As with ChangeGUID, only order separates
    ''' them on the wire.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/IdentifyObjects", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function IdentifyObjects(ByVal aliasGuid As String, ByVal activeGuid As String) As RequestResult
        ' The element 0 cast below depends on this operation being declared to return
        ' RequestResult.
        Dim results() As Object = Me.Invoke("IdentifyObjects", New Object() {aliasGuid, activeGuid})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of IdentifyObjects, with the same argument order.
    ''' </summary>
    Public Function BeginIdentifyObjects(ByVal aliasGuid As String, ByVal activeGuid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("IdentifyObjects", New Object() {aliasGuid, activeGuid}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' EndInvoke blocks if the IdentifyObjects reply has not yet arrived.
    ''' </summary>
    Public Function EndIdentifyObjects(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Sends newUserName and newUserPassword as plain string elements in the SOAP body, in that
    ''' order.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RegisterUser", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RegisterUser(ByVal newUserName As String, ByVal newUserPassword As String) As RequestResult
        ' The password is placed in the argument array as given; this client applies no
        ' transformation to it before serialization.
        Dim results() As Object = Me.Invoke("RegisterUser", New Object() {newUserName, newUserPassword})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of RegisterUser; it sends the same body.
    ''' </summary>
    Public Function BeginRegisterUser(ByVal newUserName As String, ByVal newUserPassword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RegisterUser", New Object() {newUserName, newUserPassword}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Returns the RequestResult for RegisterUser.
    ''' </summary>
    Public Function EndRegisterUser(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' A single string argument, userName. The reply type here is RequestResultWithXml, unlike the
    ''' other user-management operations, which return RequestResult.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/DeleteUser", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DeleteUser(ByVal userName As String) As RequestResultWithXml
        ' With one parameter, the wrapper element holds exactly one child named userName.
        Dim results() As Object = Me.Invoke("DeleteUser", New Object() {userName})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of DeleteUser.
    ''' </summary>
    Public Function BeginDeleteUser(ByVal userName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DeleteUser", New Object() {userName}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' The cast must stay RequestResultWithXml to match the blocking DeleteUser's return type.
    ''' </summary>
    Public Function EndDeleteUser(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends userName, role and domainId in that order; role is passed as free text, not an
    ''' enumeration.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/GrantUserRights", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GrantUserRights(ByVal userName As String, ByVal role As String, ByVal domainId As Integer) As RequestResult
        ' userName and role are both String, so their relative order in this array must follow the
        ' parameter list exactly.
        Dim results() As Object = Me.Invoke("GrantUserRights", New Object() {userName, role, domainId})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of GrantUserRights, with the same three arguments.
    ''' </summary>
    Public Function BeginGrantUserRights(ByVal userName As String, ByVal role As String, ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GrantUserRights", New Object() {userName, role, domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes GrantUserRights and returns a RequestResult.
    ''' </summary>
    Public Function EndGrantUserRights(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Sends userName and domainId. Unlike GrantUserRights, no role is sent.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/DenyUserRights", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DenyUserRights(ByVal userName As String, ByVal domainId As Integer) As RequestResult
        ' Two arguments, a String and then an Integer, boxed into the array.
        Dim results() As Object = Me.Invoke("DenyUserRights", New Object() {userName, domainId})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of DenyUserRights.
    ''' </summary>
    Public Function BeginDenyUserRights(ByVal userName As String, ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DenyUserRights", New Object() {userName, domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Returns the RequestResult for DenyUserRights.
    ''' </summary>
    Public Function EndDenyUserRights(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Sends userName first and guid second, both strings.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/ChangeGUIDOwner", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ChangeGUIDOwner(ByVal userName As String, ByVal guid As String) As RequestResult
        ' Reversing these two strings would send the GUID under the userName element without any
        ' local error.
        Dim results() As Object = Me.Invoke("ChangeGUIDOwner", New Object() {userName, guid})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of ChangeGUIDOwner, with the same order.
    ''' </summary>
    Public Function BeginChangeGUIDOwner(ByVal userName As String, ByVal guid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ChangeGUIDOwner", New Object() {userName, guid}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes ChangeGUIDOwner and returns a RequestResult.
    ''' </summary>
    Public Function EndChangeGUIDOwner(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Four integers are sent as two pairs: objectClassId1 with domainId1, then objectClassId2 with
    ''' domainId2. The element names carry the pairing.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/IdentifyObjectClasses", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function IdentifyObjectClasses(ByVal objectClassId1 As Integer, ByVal domainId1 As Integer, ByVal objectClassId2 As Integer, ByVal domainId2 As Integer) As RequestResult
        ' All four values are Integer, so any reordering here still serializes but misassigns the
        ' pairs on the wire.
        Dim results() As Object = Me.Invoke("IdentifyObjectClasses", New Object() {objectClassId1, domainId1, objectClassId2, domainId2})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of IdentifyObjectClasses; its four integers keep the same pair order.
    ''' </summary>
    Public Function BeginIdentifyObjectClasses(ByVal objectClassId1 As Integer, ByVal domainId1 As Integer, ByVal objectClassId2 As Integer, ByVal domainId2 As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("IdentifyObjectClasses", New Object() {objectClassId1, domainId1, objectClassId2, domainId2}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Returns the RequestResult for IdentifyObjectClasses.
    ''' </summary>
    Public Function EndIdentifyObjectClasses(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Sends idBlockSpec as literal XML, then domainId, objectClassName as text and unique as a
    ''' boolean.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RegisterObjectIDBlock", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RegisterObjectIDBlock(ByVal idBlockSpec As XmlElement, ByVal domainId As Integer, ByVal objectClassName As String, ByVal unique As Boolean) As RequestResultWithXml
        ' The XmlElement is embedded in the request body as is, not as an escaped string.
        Dim results() As Object = Me.Invoke("RegisterObjectIDBlock", New Object() {idBlockSpec, domainId, objectClassName, unique})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of RegisterObjectIDBlock; the four arguments come before the callback and state.
    ''' </summary>
    Public Function BeginRegisterObjectIDBlock(ByVal idBlockSpec As XmlElement, ByVal domainId As Integer, ByVal objectClassName As String, ByVal unique As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RegisterObjectIDBlock", New Object() {idBlockSpec, domainId, objectClassName, unique}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes RegisterObjectIDBlock and casts element 0 to RequestResultWithXml.
    ''' </summary>
    Public Function EndRegisterObjectIDBlock(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends objectClassId and the unique flag. No domainId is passed, unlike most class-scoped
    ''' operations here.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/ChangeUniquenessForObjectClass", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ChangeUniquenessForObjectClass(ByVal objectClassId As Integer, ByVal unique As Boolean) As RequestResultWithXml
        ' Integer, then Boolean, in the parameter order.
        Dim results() As Object = Me.Invoke("ChangeUniquenessForObjectClass", New Object() {objectClassId, unique})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of ChangeUniquenessForObjectClass.
    ''' </summary>
    Public Function BeginChangeUniquenessForObjectClass(ByVal objectClassId As Integer, ByVal unique As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ChangeUniquenessForObjectClass", New Object() {objectClassId, unique}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Returns RequestResultWithXml, matching the blocking method.
    ''' </summary>
    Public Function EndChangeUniquenessForObjectClass(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends an idBlock XML element with objectClassId and domainId. No GUID is sent, in contrast
    ''' to RegisterNewObjectWithGUID below.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RegisterNewObject", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RegisterNewObject(ByVal idBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer) As RequestResultWithXml
        ' The argument array has the same shape as RetrieveGUID and DeleteObjectByIDBlock; only
        ' the method name string selects the operation.
        Dim results() As Object = Me.Invoke("RegisterNewObject", New Object() {idBlock, objectClassId, domainId})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of RegisterNewObject.
    ''' </summary>
    Public Function BeginRegisterNewObject(ByVal idBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RegisterNewObject", New Object() {idBlock, objectClassId, domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes RegisterNewObject and returns RequestResultWithXml.
    ''' </summary>
    Public Function EndRegisterNewObject(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Same as RegisterNewObject but with a fourth string element, guid, after domainId.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RegisterNewObjectWithGUID", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RegisterNewObjectWithGUID(ByVal idBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer, ByVal guid As String) As RequestResultWithXml
        ' guid must stay last in the array because the wrapper element lists it last.
        Dim results() As Object = Me.Invoke("RegisterNewObjectWithGUID", New Object() {idBlock, objectClassId, domainId, guid})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of RegisterNewObjectWithGUID.
    ''' </summary>
    Public Function BeginRegisterNewObjectWithGUID(ByVal idBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer, ByVal guid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RegisterNewObjectWithGUID", New Object() {idBlock, objectClassId, domainId, guid}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Returns RequestResultWithXml for RegisterNewObjectWithGUID.
    ''' </summary>
    Public Function EndRegisterNewObjectWithGUID(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends newIdBlock as XML, then objectClassId, domainId and guid; the argument list has the
    ''' same shape as RegisterNewObjectWithGUID.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/ChangeObjectIDBlock", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ChangeObjectIDBlock(ByVal newIdBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer, ByVal guid As String) As RequestResultWithXml
        ' Only the name string separates this request's handling from RegisterNewObjectWithGUID
        ' and RegisterObjectAliasToGUID, which take identical argument lists.
        Dim results() As Object = Me.Invoke("ChangeObjectIDBlock", New Object() {newIdBlock, objectClassId, domainId, guid})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of ChangeObjectIDBlock.
    ''' </summary>
    Public Function BeginChangeObjectIDBlock(ByVal newIdBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer, ByVal guid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ChangeObjectIDBlock", New Object() {newIdBlock, objectClassId, domainId, guid}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes ChangeObjectIDBlock and returns RequestResultWithXml.
    ''' </summary>
    Public Function EndChangeObjectIDBlock(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends idBlock, objectClassId and domainId, and the reply is a RequestResult with no XML
    ''' payload.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/DeleteObjectByIDBlock", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DeleteObjectByIDBlock(ByVal idBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer) As RequestResult
        ' Same argument order as RetrieveGUID: the XML block first, then the two integers.
        Dim results() As Object = Me.Invoke("DeleteObjectByIDBlock", New Object() {idBlock, objectClassId, domainId})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of DeleteObjectByIDBlock.
    ''' </summary>
    Public Function BeginDeleteObjectByIDBlock(ByVal idBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DeleteObjectByIDBlock", New Object() {idBlock, objectClassId, domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Returns the RequestResult for DeleteObjectByIDBlock.
    ''' </summary>
    Public Function EndDeleteObjectByIDBlock(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Sends guid and domainId, with no XML block, in contrast to DeleteObjectByIDBlock.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/DeleteObject", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DeleteObject(ByVal guid As String, ByVal domainId As Integer) As RequestResult
        ' The string is sent first and the integer second.
        Dim results() As Object = Me.Invoke("DeleteObject", New Object() {guid, domainId})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of DeleteObject.
    ''' </summary>
    Public Function BeginDeleteObject(ByVal guid As String, ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DeleteObject", New Object() {guid, domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes DeleteObject and returns a RequestResult.
    ''' </summary>
    Public Function EndDeleteObject(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' A single userName string is sent, and the reply type carries XML.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/GetUserRights", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetUserRights(ByVal userName As String) As RequestResultWithXml
        ' One-element argument array for userName.
        Dim results() As Object = Me.Invoke("GetUserRights", New Object() {userName})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of GetUserRights.
    ''' </summary>
    Public Function BeginGetUserRights(ByVal userName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetUserRights", New Object() {userName}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes GetUserRights and returns RequestResultWithXml.
    ''' </summary>
    Public Function EndGetUserRights(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends domainFullName as text and is declared to return RequestResultWithId, the third reply
    ''' type in this class.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/GetDomainId", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetDomainId(ByVal domainFullName As String) As RequestResultWithId
        Dim results() As Object = Me.Invoke("GetDomainId", New Object() {domainFullName})
        ' The cast here targets RequestResultWithId; this method and GetObjectClassId are the only
        ' two with this reply type.
        Return CType(results(0),RequestResultWithId)
    End Function
    
    ''' <summary>
    ''' Begin form of GetDomainId.
    ''' </summary>
    Public Function BeginGetDomainId(ByVal domainFullName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetDomainId", New Object() {domainFullName}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' The End form must cast to RequestResultWithId as well, matching the blocking GetDomainId.
    ''' </summary>
    Public Function EndGetDomainId(ByVal asyncResult As System.IAsyncResult) As RequestResultWithId
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithId)
    End Function
    
    ''' <summary>
    ''' Sends one guid string and returns RequestResultWithXml.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/GetGUIDOwner", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetGUIDOwner(ByVal guid As String) As RequestResultWithXml
        ' One-element argument array for guid.
        Dim results() As Object = Me.Invoke("GetGUIDOwner", New Object() {guid})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of GetGUIDOwner.
    ''' </summary>
    Public Function BeginGetGUIDOwner(ByVal guid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetGUIDOwner", New Object() {guid}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes GetGUIDOwner.
    ''' </summary>
    Public Function EndGetGUIDOwner(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends the objectClass name as text plus domainId, and returns RequestResultWithId like
    ''' GetDomainId.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/GetObjectClassId", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetObjectClassId(ByVal objectClass As String, ByVal domainId As Integer) As RequestResultWithId
        Dim results() As Object = Me.Invoke("GetObjectClassId", New Object() {objectClass, domainId})
        ' Casts element 0 to RequestResultWithId.
        Return CType(results(0),RequestResultWithId)
    End Function
    
    ''' <summary>
    ''' Begin form of GetObjectClassId.
    ''' </summary>
    Public Function BeginGetObjectClassId(ByVal objectClass As String, ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetObjectClassId", New Object() {objectClass, domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes GetObjectClassId and returns RequestResultWithId.
    ''' </summary>
    Public Function EndGetObjectClassId(ByVal asyncResult As System.IAsyncResult) As RequestResultWithId
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithId)
    End Function
    
    ''' <summary>
    ''' Parameterless, like GetAvailableUserRoles; the body is an empty wrapper element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/GetUsers", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetUsers() As RequestResultWithXml
        ' The empty argument array again has upper bound -1.
        Dim results() As Object = Me.Invoke("GetUsers", New Object(-1) {})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of GetUsers, with no operation arguments.
    ''' </summary>
    Public Function BeginGetUsers(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetUsers", New Object(-1) {}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes GetUsers and returns RequestResultWithXml.
    ''' </summary>
    Public Function EndGetUsers(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends one domainId integer and returns a RequestResult.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/DeleteDomain", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DeleteDomain(ByVal domainId As Integer) As RequestResult
        ' One boxed Integer in the argument array.
        Dim results() As Object = Me.Invoke("DeleteDomain", New Object() {domainId})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of DeleteDomain.
    ''' </summary>
    Public Function BeginDeleteDomain(ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DeleteDomain", New Object() {domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes DeleteDomain.
    ''' </summary>
    Public Function EndDeleteDomain(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Sends idBlock, objectClassId, domainId and guid, so the argument list has the same shape as
    ''' RegisterNewObjectWithGUID.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RegisterObjectAliasToGUID", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RegisterObjectAliasToGUID(ByVal idBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer, ByVal guid As String) As RequestResultWithXml
        ' guid is the last element, matching its place in the parameter list.
        Dim results() As Object = Me.Invoke("RegisterObjectAliasToGUID", New Object() {idBlock, objectClassId, domainId, guid})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of RegisterObjectAliasToGUID.
    ''' </summary>
    Public Function BeginRegisterObjectAliasToGUID(ByVal idBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer, ByVal guid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RegisterObjectAliasToGUID", New Object() {idBlock, objectClassId, domainId, guid}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes RegisterObjectAliasToGUID and returns RequestResultWithXml.
    ''' </summary>
    Public Function EndRegisterObjectAliasToGUID(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' The longest argument list here, with two triples of XML block, class id and domain id. The
    ''' first triple is named target and the second original, and both triples have the same types.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RegisterObjectAliasToIdBlock", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RegisterObjectAliasToIdBlock(ByVal idBlock As XmlElement, ByVal targetObjectClassId As Integer, ByVal targetDomainId As Integer, ByVal existingIdBlock As XmlElement, ByVal originalObjectClassId As Integer, ByVal originalDomainId As Integer) As RequestResultWithXml
        ' Because each triple has the same types, swapping the triples in this array would
        ' serialize without error and send each value under the other triple's names.
        Dim results() As Object = Me.Invoke("RegisterObjectAliasToIdBlock", New Object() {idBlock, targetObjectClassId, targetDomainId, existingIdBlock, originalObjectClassId, originalDomainId})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of RegisterObjectAliasToIdBlock; the six arguments keep the same order before the
    ''' callback and state.
    ''' </summary>
    Public Function BeginRegisterObjectAliasToIdBlock(ByVal idBlock As XmlElement, ByVal targetObjectClassId As Integer, ByVal targetDomainId As Integer, ByVal existingIdBlock As XmlElement, ByVal originalObjectClassId As Integer, ByVal originalDomainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RegisterObjectAliasToIdBlock", New Object() {idBlock, targetObjectClassId, targetDomainId, existingIdBlock, originalObjectClassId, originalDomainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes RegisterObjectAliasToIdBlock and returns RequestResultWithXml.
    ''' </summary>
    Public Function EndRegisterObjectAliasToIdBlock(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends idBlock with objectClassId and domainId, and returns RequestResultWithXml.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RetrieveGUID", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RetrieveGUID(ByVal idBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer) As RequestResultWithXml
        ' Same argument shape as RegisterNewObject; the name string alone picks the remote
        ' operation.
        Dim results() As Object = Me.Invoke("RetrieveGUID", New Object() {idBlock, objectClassId, domainId})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of RetrieveGUID.
    ''' </summary>
    Public Function BeginRetrieveGUID(ByVal idBlock As XmlElement, ByVal objectClassId As Integer, ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RetrieveGUID", New Object() {idBlock, objectClassId, domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes RetrieveGUID.
    ''' </summary>
    Public Function EndRetrieveGUID(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' The batch form of RetrieveGUID takes three parallel arrays. The client sends them as given
    ''' and does not check that their lengths match.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/MassRetrieveGUIDs", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function MassRetrieveGUIDs(ByVal idBlocks() As XmlElement, ByVal objectClassIds() As Integer, ByVal domainIds() As Integer) As RequestResultWithXml
        ' Each array is one element of the argument array, so the count stays three.
        Dim results() As Object = Me.Invoke("MassRetrieveGUIDs", New Object() {idBlocks, objectClassIds, domainIds})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of MassRetrieveGUIDs.
    ''' </summary>
    Public Function BeginMassRetrieveGUIDs(ByVal idBlocks() As XmlElement, ByVal objectClassIds() As Integer, ByVal domainIds() As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("MassRetrieveGUIDs", New Object() {idBlocks, objectClassIds, domainIds}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes MassRetrieveGUIDs and returns RequestResultWithXml.
    ''' </summary>
    Public Function EndMassRetrieveGUIDs(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends guid and the withPublicAccess flag; the flag goes out as a boolean element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RetrieveObjects", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RetrieveObjects(ByVal guid As String, ByVal withPublicAccess As Boolean) As RequestResultWithXml
        ' String first, Boolean second.
        Dim results() As Object = Me.Invoke("RetrieveObjects", New Object() {guid, withPublicAccess})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of RetrieveObjects.
    ''' </summary>
    Public Function BeginRetrieveObjects(ByVal guid As String, ByVal withPublicAccess As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RetrieveObjects", New Object() {guid, withPublicAccess}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes RetrieveObjects.
    ''' </summary>
    Public Function EndRetrieveObjects(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends guid and domainId, the reverse lookup of RetrieveGUID's XML-block input.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RetrieveIDBlock", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RetrieveIDBlock(ByVal guid As String, ByVal domainId As Integer) As RequestResultWithXml
        ' The argument array has the same shape as DeleteObject.
        Dim results() As Object = Me.Invoke("RetrieveIDBlock", New Object() {guid, domainId})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of RetrieveIDBlock.
    ''' </summary>
    Public Function BeginRetrieveIDBlock(ByVal guid As String, ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RetrieveIDBlock", New Object() {guid, domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes RetrieveIDBlock and returns RequestResultWithXml.
    ''' </summary>
    Public Function EndRetrieveIDBlock(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' The parameter order here is domainId first, then objectClassId, the reverse of most
    ''' operations in this class.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/RetrieveAllIDBlocksFromDomain", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RetrieveAllIDBlocksFromDomain(ByVal domainId As Integer, ByVal objectClassId As Integer) As RequestResultWithXml
        ' Both values are Integer, so a caller used to the objectClassId-first order elsewhere
        ' could pass them swapped without any compile-time error.
        Dim results() As Object = Me.Invoke("RetrieveAllIDBlocksFromDomain", New Object() {domainId, objectClassId})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of RetrieveAllIDBlocksFromDomain; domainId still comes first.
    ''' </summary>
    Public Function BeginRetrieveAllIDBlocksFromDomain(ByVal domainId As Integer, ByVal objectClassId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("RetrieveAllIDBlocksFromDomain", New Object() {domainId, objectClassId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes RetrieveAllIDBlocksFromDomain.
    ''' </summary>
    Public Function EndRetrieveAllIDBlocksFromDomain(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends domainId and two boolean flags, recursive then withPublicAccess; GetObjectClasses uses
    ''' the same signature.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/GetSubDomains", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetSubDomains(ByVal domainId As Integer, ByVal recursive As Boolean, ByVal withPublicAccess As Boolean) As RequestResultWithXml
        ' The two Booleans are distinguished only by position, so their order here must match the
        ' parameter list.
        Dim results() As Object = Me.Invoke("GetSubDomains", New Object() {domainId, recursive, withPublicAccess})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of GetSubDomains.
    ''' </summary>
    Public Function BeginGetSubDomains(ByVal domainId As Integer, ByVal recursive As Boolean, ByVal withPublicAccess As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetSubDomains", New Object() {domainId, recursive, withPublicAccess}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes GetSubDomains and returns RequestResultWithXml.
    ''' </summary>
    Public Function EndGetSubDomains(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Sends one domainId and returns RequestResultWithXml.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/GetDomainInfo", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetDomainInfo(ByVal domainId As Integer) As RequestResultWithXml
        ' One boxed Integer in the argument array.
        Dim results() As Object = Me.Invoke("GetDomainInfo", New Object() {domainId})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of GetDomainInfo.
    ''' </summary>
    Public Function BeginGetDomainInfo(ByVal domainId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetDomainInfo", New Object() {domainId}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes GetDomainInfo.
    ''' </summary>
    Public Function EndGetDomainInfo(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Only newPassword is sent. No user name is passed, so the target user is not chosen by this
    ''' client.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/ChangePassword", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ChangePassword(ByVal newPassword As String) As RequestResult
        ' One-element string argument array.
        Dim results() As Object = Me.Invoke("ChangePassword", New Object() {newPassword})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of ChangePassword.
    ''' </summary>
    Public Function BeginChangePassword(ByVal newPassword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ChangePassword", New Object() {newPassword}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes ChangePassword and returns a RequestResult.
    ''' </summary>
    Public Function EndChangePassword(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Sends a single userName and returns a RequestResult, with the same argument shape as
    ''' DeleteUser but a different reply type.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/WipeOutPassword", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function WipeOutPassword(ByVal userName As String) As RequestResult
        ' One-element string argument array for userName.
        Dim results() As Object = Me.Invoke("WipeOutPassword", New Object() {userName})
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Begin form of WipeOutPassword.
    ''' </summary>
    Public Function BeginWipeOutPassword(ByVal userName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("WipeOutPassword", New Object() {userName}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes WipeOutPassword.
    ''' </summary>
    Public Function EndWipeOutPassword(ByVal asyncResult As System.IAsyncResult) As RequestResult
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResult)
    End Function
    
    ''' <summary>
    ''' Same argument list as GetSubDomains: domainId, recursive, then withPublicAccess.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://Torvirio/TOBIS/GetObjectClasses", RequestNamespace:="http://Torvirio/TOBIS", ResponseNamespace:="http://Torvirio/TOBIS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetObjectClasses(ByVal domainId As Integer, ByVal recursive As Boolean, ByVal withPublicAccess As Boolean) As RequestResultWithXml
        ' Both operations share this argument shape, so the name string is what routes the request
        ' to GetObjectClasses.
        Dim results() As Object = Me.Invoke("GetObjectClasses", New Object() {domainId, recursive, withPublicAccess})
        Return CType(results(0),RequestResultWithXml)
    End Function
    
    ''' <summary>
    ''' Begin form of GetObjectClasses, with the same flag order.
    ''' </summary>
    Public Function BeginGetObjectClasses(ByVal domainId As Integer, ByVal recursive As Boolean, ByVal withPublicAccess As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetObjectClasses", New Object() {domainId, recursive, withPublicAccess}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Completes GetObjectClasses and returns RequestResultWithXml.
    ''' </summary>
    Public Function EndGetObjectClasses(ByVal asyncResult As System.IAsyncResult) As RequestResultWithXml
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),RequestResultWithXml)
    End Function
End Class
