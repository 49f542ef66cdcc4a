' Defines a SOAP client for a remote index service that answers questions about map layers,
' metadata, attributes, themes, products and download options. Each remote operation comes in
' three forms: a blocking function that calls Invoke and casts the first result, two Async
' overloads that start the same call through InvokeAsync, and a private callback that wraps the
' outcome in a typed event args object and raises the matching Completed event. The endpoint comes
' from application settings. The Url and UseDefaultCredentials overrides share one flag, so that
' default credentials turned on for a localhost endpoint are dropped when the client is pointed
' elsewhere.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace gov.usgs.cr.ags
    
    ''' <summary>
    ''' The binding name and namespace on this attribute must match the service description.
    ''' SoapHttpClientProtocol does the serializing and the HTTP transport, so every member here
    ''' only supplies operation names, argument arrays and result casts.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Index_Service_SOAPSoap", [Namespace]:="http://gov.usgs.eros/")>  _
    Public Class Index_Service_SOAP
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these fields holds the completion delegate for one operation. It stays Nothing
        ''' until the first Async call for that operation, and that delegate is then reused for
        ''' every later call.
        ''' </summary>
        Private return_WMS_URLsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_WMS_URLs_ORTHOOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_Meta_URLsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_Attribute_ListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_AttributesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_Attributes_OrthoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_Attributes_ElevationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_Attributes_LandCoverOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_Product_Size_InfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_Download_OptionsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_ThemesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_Product_InfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private return_Product_List_By_ThemeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has chosen the credential setting, or when the constructor found a
        ''' non-local URL. While it is False, the Url setter may clear default credentials that the
        ''' constructor turned on for a local endpoint.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Order matters here: the URL is assigned first, and the explicit flag is set last,
        ''' because assigning UseDefaultCredentials through the shadowed property sets the flag to
        ''' True as a side effect.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This goes through the shadowed Url setter. At this point the base URL has not been
            ' set by this constructor, so the setter's "was local" test sees the base value and
            ' normally leaves credentials alone.
            Me.Url = My.MySettings.Default.OnlineDataPlugin_gov_usgs_cr_ags_Index_Service_SOAP
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The line above went through the shadowed setter and set the flag to True.
                ' Setting it back to False marks the credentials as the constructor's own choice,
                ' so a later move to a remote URL may undo it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' With a remote URL, the flag is True, so the Url setter never touches credentials
                ' for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base property only for callers typed as this class. Code holding the
        ''' object as SoapHttpClientProtocol or a base type reaches the base Url directly and skips
        ''' the credential check below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property directly, so the explicit flag stays False.
                    ' Going through Me.UseDefaultCredentials would set the flag.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is assigned after the check because the check must see the old value
                ' in MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like Url, this shadows the base member, so only assignments through this type record
        ''' that the caller chose explicitly.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' After any assignment here, even False, the Url setter no longer changes
                ' credentials when the endpoint moves.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event fires once per finished Async call of its operation. Its typed args
        ''' carry Results, Error, Cancelled and the userState passed to the Async overload, so
        ''' handlers can tell concurrent calls apart.
        ''' </summary>
        Public Event return_WMS_URLsCompleted As return_WMS_URLsCompletedEventHandler
        
        Public Event return_WMS_URLs_ORTHOCompleted As return_WMS_URLs_ORTHOCompletedEventHandler
        
        Public Event return_Meta_URLsCompleted As return_Meta_URLsCompletedEventHandler
        
        Public Event return_Attribute_ListCompleted As return_Attribute_ListCompletedEventHandler
        
        Public Event return_AttributesCompleted As return_AttributesCompletedEventHandler
        
        Public Event return_Attributes_OrthoCompleted As return_Attributes_OrthoCompletedEventHandler
        
        Public Event return_Attributes_ElevationCompleted As return_Attributes_ElevationCompletedEventHandler
        
        Public Event return_Attributes_LandCoverCompleted As return_Attributes_LandCoverCompletedEventHandler
        
        Public Event return_Product_Size_InfoCompleted As return_Product_Size_InfoCompletedEventHandler
        
        Public Event return_Download_OptionsCompleted As return_Download_OptionsCompletedEventHandler
        
        Public Event return_ThemesCompleted As return_ThemesCompletedEventHandler
        
        Public Event return_Product_InfoCompleted As return_Product_InfoCompletedEventHandler
        
        Public Event return_Product_List_By_ThemeCompleted As return_Product_List_By_ThemeCompletedEventHandler
        
        ''' <summary>
        ''' The SOAP action, request and response namespaces, literal use and wrapped parameter
        ''' style on this attribute set the message shape. Changing a parameter name or order here
        ''' changes the request element the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_WMS_URLs", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_WMS_URLs(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer) As WMSAttributes()
            ' Invoke serializes the arguments in the order of this array, sends the request and
            ' blocks until a reply arrives. A SOAP fault or a transport failure surfaces as an
            ' exception from this call.
            Dim results() As Object = Me.Invoke("return_WMS_URLs", New Object() {XMin, YMin, XMax, YMax, EPSG})
            ' The return value is the first element of the results array. If the response carries
            ' no array, the cast yields Nothing instead of failing, so callers must handle Nothing
            ' as well as an empty array.
            Return CType(results(0),WMSAttributes())
        End Function
        
        ''' <summary>
        ''' Passing Nothing as userState leaves the caller without a token for CancelAsync or for
        ''' matching the Completed event to this request.
        ''' </summary>
        Public Overloads Sub return_WMS_URLsAsync(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer)
            Me.return_WMS_URLsAsync(XMin, YMin, XMax, YMax, EPSG, Nothing)
        End Sub
        
        ''' <summary>
        ''' Takes the same bounding values and EPSG value as the blocking call, plus a caller token
        ''' that comes back unchanged in the event args.
        ''' </summary>
        Public Overloads Sub return_WMS_URLsAsync(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer, ByVal userState As Object)
            ' The delegate is created lazily, once per instance, and then shared by every later
            ' call of this operation.
            If (Me.return_WMS_URLsOperationCompleted Is Nothing) Then
                Me.return_WMS_URLsOperationCompleted = AddressOf Me.Onreturn_WMS_URLsOperationCompleted
            End If
            ' InvokeAsync returns at once. When the reply, an error or a cancellation arrives, the
            ' base class calls the cached delegate with an InvokeCompletedEventArgs.
            Me.InvokeAsync("return_WMS_URLs", New Object() {XMin, YMin, XMax, YMax, EPSG}, Me.return_WMS_URLsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when InvokeAsync finishes. arg is always the InvokeCompletedEventArgs built by the
        ''' base class, which is why the cast below is made without a check.
        ''' </summary>
        Private Sub Onreturn_WMS_URLsOperationCompleted(ByVal arg As Object)
            ' The hidden field behind the event is Nothing when nobody has subscribed. In that
            ' case the result is dropped without building an args object.
            If (Not (Me.return_WMS_URLsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors are not thrown here. They travel in invokeArgs.Error, and handlers should
                ' check Error and Cancelled before they read the result.
                RaiseEvent return_WMS_URLsCompleted(Me, New return_WMS_URLsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same request shape and WMSAttributes result as return_WMS_URLs, but sent as a different
        ''' SOAP action, so the server answers with a different set of records.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_WMS_URLs_ORTHO", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_WMS_URLs_ORTHO(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer) As WMSAttributes()
            Dim results() As Object = Me.Invoke("return_WMS_URLs_ORTHO", New Object() {XMin, YMin, XMax, YMax, EPSG})
            Return CType(results(0),WMSAttributes())
        End Function
        
        Public Overloads Sub return_WMS_URLs_ORTHOAsync(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer)
            Me.return_WMS_URLs_ORTHOAsync(XMin, YMin, XMax, YMax, EPSG, Nothing)
        End Sub
        
        Public Overloads Sub return_WMS_URLs_ORTHOAsync(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer, ByVal userState As Object)
            If (Me.return_WMS_URLs_ORTHOOperationCompleted Is Nothing) Then
                Me.return_WMS_URLs_ORTHOOperationCompleted = AddressOf Me.Onreturn_WMS_URLs_ORTHOOperationCompleted
            End If
            Me.InvokeAsync("return_WMS_URLs_ORTHO", New Object() {XMin, YMin, XMax, YMax, EPSG}, Me.return_WMS_URLs_ORTHOOperationCompleted, userState)
        End Sub
        
        Private Sub Onreturn_WMS_URLs_ORTHOOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_WMS_URLs_ORTHOCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_WMS_URLs_ORTHOCompleted(Me, New return_WMS_URLs_ORTHOCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same bounding values and EPSG value as the WMS calls, but its result is
        ''' deserialized as MetaAttributes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_Meta_URLs", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_Meta_URLs(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer) As MetaAttributes()
            Dim results() As Object = Me.Invoke("return_Meta_URLs", New Object() {XMin, YMin, XMax, YMax, EPSG})
            Return CType(results(0),MetaAttributes())
        End Function
        
        Public Overloads Sub return_Meta_URLsAsync(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer)
            Me.return_Meta_URLsAsync(XMin, YMin, XMax, YMax, EPSG, Nothing)
        End Sub
        
        Public Overloads Sub return_Meta_URLsAsync(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer, ByVal userState As Object)
            If (Me.return_Meta_URLsOperationCompleted Is Nothing) Then
                Me.return_Meta_URLsOperationCompleted = AddressOf Me.Onreturn_Meta_URLsOperationCompleted
            End If
            Me.InvokeAsync("return_Meta_URLs", New Object() {XMin, YMin, XMax, YMax, EPSG}, Me.return_Meta_URLsOperationCompleted, userState)
        End Sub
        
        Private Sub Onreturn_Meta_URLsOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_Meta_URLsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_Meta_URLsCompleted(Me, New return_Meta_URLsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no arguments, and its result is a plain string array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_Attribute_List", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_Attribute_List() As String()
            ' New Object(-1) {} is an empty array, so the request element carries no child
            ' parameters.
            Dim results() As Object = Me.Invoke("return_Attribute_List", New Object(-1) {})
            Return CType(results(0),String())
        End Function
        
        Public Overloads Sub return_Attribute_ListAsync()
            Me.return_Attribute_ListAsync(Nothing)
        End Sub
        
        Public Overloads Sub return_Attribute_ListAsync(ByVal userState As Object)
            If (Me.return_Attribute_ListOperationCompleted Is Nothing) Then
                Me.return_Attribute_ListOperationCompleted = AddressOf Me.Onreturn_Attribute_ListOperationCompleted
            End If
            Me.InvokeAsync("return_Attribute_List", New Object(-1) {}, Me.return_Attribute_ListOperationCompleted, userState)
        End Sub
        
        Private Sub Onreturn_Attribute_ListOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_Attribute_ListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_Attribute_ListCompleted(Me, New return_Attribute_ListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The result is a jagged array: one inner array of CustomAttributes per outer entry. The
        ''' first XmlArrayItem attribute (NestingLevel 1) applies to the inner level, and the one
        ''' named ArrayOfCustomAttributes names each outer item element. Attribs is sent as a single
        ''' string, and any list format inside it is up to the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_Attributes", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_Attributes(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute(NestingLevel:=1)> <System.Xml.Serialization.XmlArrayItemAttribute("ArrayOfCustomAttributes")> CustomAttributes()()
            ' Attribs goes first in the argument array, matching the parameter order the server's
            ' wrapped request element expects.
            Dim results() As Object = Me.Invoke("return_Attributes", New Object() {Attribs, XMin, YMin, XMax, YMax, EPSG})
            ' The jagged cast needs the deserializer to produce CustomAttributes()(). A flat array
            ' would fail this cast.
            Return CType(results(0),CustomAttributes()())
        End Function
        
        Public Overloads Sub return_AttributesAsync(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer)
            Me.return_AttributesAsync(Attribs, XMin, YMin, XMax, YMax, EPSG, Nothing)
        End Sub
        
        Public Overloads Sub return_AttributesAsync(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer, ByVal userState As Object)
            If (Me.return_AttributesOperationCompleted Is Nothing) Then
                Me.return_AttributesOperationCompleted = AddressOf Me.Onreturn_AttributesOperationCompleted
            End If
            Me.InvokeAsync("return_Attributes", New Object() {Attribs, XMin, YMin, XMax, YMax, EPSG}, Me.return_AttributesOperationCompleted, userState)
        End Sub
        
        Private Sub Onreturn_AttributesOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_AttributesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_AttributesCompleted(Me, New return_AttributesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same arguments and jagged result as return_Attributes, sent to the Ortho action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_Attributes_Ortho", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_Attributes_Ortho(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute(NestingLevel:=1)> <System.Xml.Serialization.XmlArrayItemAttribute("ArrayOfCustomAttributes")> CustomAttributes()()
            Dim results() As Object = Me.Invoke("return_Attributes_Ortho", New Object() {Attribs, XMin, YMin, XMax, YMax, EPSG})
            Return CType(results(0),CustomAttributes()())
        End Function
        
        Public Overloads Sub return_Attributes_OrthoAsync(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer)
            Me.return_Attributes_OrthoAsync(Attribs, XMin, YMin, XMax, YMax, EPSG, Nothing)
        End Sub
        
        Public Overloads Sub return_Attributes_OrthoAsync(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer, ByVal userState As Object)
            If (Me.return_Attributes_OrthoOperationCompleted Is Nothing) Then
                Me.return_Attributes_OrthoOperationCompleted = AddressOf Me.Onreturn_Attributes_OrthoOperationCompleted
            End If
            Me.InvokeAsync("return_Attributes_Ortho", New Object() {Attribs, XMin, YMin, XMax, YMax, EPSG}, Me.return_Attributes_OrthoOperationCompleted, userState)
        End Sub
        
        Private Sub Onreturn_Attributes_OrthoOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_Attributes_OrthoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_Attributes_OrthoCompleted(Me, New return_Attributes_OrthoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The two XmlArrayItem attributes here are listed in the opposite order to
        ''' return_Attributes. Because each one targets a different nesting level, the order does
        ''' not change the XML mapping.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_Attributes_Elevation", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_Attributes_Elevation(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("ArrayOfCustomAttributes"), System.Xml.Serialization.XmlArrayItemAttribute(NestingLevel:=1)> CustomAttributes()()
            Dim results() As Object = Me.Invoke("return_Attributes_Elevation", New Object() {Attribs, XMin, YMin, XMax, YMax, EPSG})
            Return CType(results(0),CustomAttributes()())
        End Function
        
        Public Overloads Sub return_Attributes_ElevationAsync(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer)
            Me.return_Attributes_ElevationAsync(Attribs, XMin, YMin, XMax, YMax, EPSG, Nothing)
        End Sub
        
        Public Overloads Sub return_Attributes_ElevationAsync(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer, ByVal userState As Object)
            If (Me.return_Attributes_ElevationOperationCompleted Is Nothing) Then
                Me.return_Attributes_ElevationOperationCompleted = AddressOf Me.Onreturn_Attributes_ElevationOperationCompleted
            End If
            Me.InvokeAsync("return_Attributes_Elevation", New Object() {Attribs, XMin, YMin, XMax, YMax, EPSG}, Me.return_Attributes_ElevationOperationCompleted, userState)
        End Sub
        
        Private Sub Onreturn_Attributes_ElevationOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_Attributes_ElevationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_Attributes_ElevationCompleted(Me, New return_Attributes_ElevationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same request and jagged CustomAttributes result as the Elevation variant, sent to the
        ''' LandCover action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_Attributes_LandCover", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_Attributes_LandCover(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("ArrayOfCustomAttributes"), System.Xml.Serialization.XmlArrayItemAttribute(NestingLevel:=1)> CustomAttributes()()
            Dim results() As Object = Me.Invoke("return_Attributes_LandCover", New Object() {Attribs, XMin, YMin, XMax, YMax, EPSG})
            Return CType(results(0),CustomAttributes()())
        End Function
        
        Public Overloads Sub return_Attributes_LandCoverAsync(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer)
            Me.return_Attributes_LandCoverAsync(Attribs, XMin, YMin, XMax, YMax, EPSG, Nothing)
        End Sub
        
        Public Overloads Sub return_Attributes_LandCoverAsync(ByVal Attribs As String, ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer, ByVal userState As Object)
            If (Me.return_Attributes_LandCoverOperationCompleted Is Nothing) Then
                Me.return_Attributes_LandCoverOperationCompleted = AddressOf Me.Onreturn_Attributes_LandCoverOperationCompleted
            End If
            Me.InvokeAsync("return_Attributes_LandCover", New Object() {Attribs, XMin, YMin, XMax, YMax, EPSG}, Me.return_Attributes_LandCoverOperationCompleted, userState)
        End Sub
        
        Private Sub Onreturn_Attributes_LandCoverOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_Attributes_LandCoverCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_Attributes_LandCoverCompleted(Me, New return_Attributes_LandCoverCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The product identifier and format travel together in the one ProductIDandFormat string.
        ''' Any parsing of that string happens on the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_Product_Size_Info", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_Product_Size_Info(ByVal ProductIDandFormat As String) As ProductSizeInfo()
            Dim results() As Object = Me.Invoke("return_Product_Size_Info", New Object() {ProductIDandFormat})
            Return CType(results(0),ProductSizeInfo())
        End Function
        
        Public Overloads Sub return_Product_Size_InfoAsync(ByVal ProductIDandFormat As String)
            Me.return_Product_Size_InfoAsync(ProductIDandFormat, Nothing)
        End Sub
        
        Public Overloads Sub return_Product_Size_InfoAsync(ByVal ProductIDandFormat As String, ByVal userState As Object)
            If (Me.return_Product_Size_InfoOperationCompleted Is Nothing) Then
                Me.return_Product_Size_InfoOperationCompleted = AddressOf Me.Onreturn_Product_Size_InfoOperationCompleted
            End If
            Me.InvokeAsync("return_Product_Size_Info", New Object() {ProductIDandFormat}, Me.return_Product_Size_InfoOperationCompleted, userState)
        End Sub
        
        Private Sub Onreturn_Product_Size_InfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_Product_Size_InfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_Product_Size_InfoCompleted(Me, New return_Product_Size_InfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ProductIDs is sent as one string. How several identifiers are joined inside it is set by
        ''' the server, not by this client.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_Download_Options", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_Download_Options(ByVal ProductIDs As String) As DownloadOptions()
            Dim results() As Object = Me.Invoke("return_Download_Options", New Object() {ProductIDs})
            Return CType(results(0),DownloadOptions())
        End Function
        
        Public Overloads Sub return_Download_OptionsAsync(ByVal ProductIDs As String)
            Me.return_Download_OptionsAsync(ProductIDs, Nothing)
        End Sub
        
        Public Overloads Sub return_Download_OptionsAsync(ByVal ProductIDs As String, ByVal userState As Object)
            If (Me.return_Download_OptionsOperationCompleted Is Nothing) Then
                Me.return_Download_OptionsOperationCompleted = AddressOf Me.Onreturn_Download_OptionsOperationCompleted
            End If
            Me.InvokeAsync("return_Download_Options", New Object() {ProductIDs}, Me.return_Download_OptionsOperationCompleted, userState)
        End Sub
        
        Private Sub Onreturn_Download_OptionsOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_Download_OptionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_Download_OptionsCompleted(Me, New return_Download_OptionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no arguments, like return_Attribute_List, and returns an array of Themes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_Themes", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_Themes() As Themes()
            Dim results() As Object = Me.Invoke("return_Themes", New Object(-1) {})
            Return CType(results(0),Themes())
        End Function
        
        Public Overloads Sub return_ThemesAsync()
            Me.return_ThemesAsync(Nothing)
        End Sub
        
        Public Overloads Sub return_ThemesAsync(ByVal userState As Object)
            If (Me.return_ThemesOperationCompleted Is Nothing) Then
                Me.return_ThemesOperationCompleted = AddressOf Me.Onreturn_ThemesOperationCompleted
            End If
            Me.InvokeAsync("return_Themes", New Object(-1) {}, Me.return_ThemesOperationCompleted, userState)
        End Sub
        
        Private Sub Onreturn_ThemesOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_ThemesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_ThemesCompleted(Me, New return_ThemesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same single-string input as return_Download_Options, but the response is deserialized as
        ''' ProductInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_Product_Info", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_Product_Info(ByVal ProductIDs As String) As ProductInfo()
            Dim results() As Object = Me.Invoke("return_Product_Info", New Object() {ProductIDs})
            Return CType(results(0),ProductInfo())
        End Function
        
        Public Overloads Sub return_Product_InfoAsync(ByVal ProductIDs As String)
            Me.return_Product_InfoAsync(ProductIDs, Nothing)
        End Sub
        
        Public Overloads Sub return_Product_InfoAsync(ByVal ProductIDs As String, ByVal userState As Object)
            If (Me.return_Product_InfoOperationCompleted Is Nothing) Then
                Me.return_Product_InfoOperationCompleted = AddressOf Me.Onreturn_Product_InfoOperationCompleted
            End If
            Me.InvokeAsync("return_Product_Info", New Object() {ProductIDs}, Me.return_Product_InfoOperationCompleted, userState)
        End Sub
        
        Private Sub Onreturn_Product_InfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_Product_InfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_Product_InfoCompleted(Me, New return_Product_InfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Theme string comes last, after the bounding values and EPSG value. This order must
        ''' match the server's parameter order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://gov.usgs.eros/return_Product_List_By_Theme", RequestNamespace:="http://gov.usgs.eros/", ResponseNamespace:="http://gov.usgs.eros/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function return_Product_List_By_Theme(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer, ByVal Theme As String) As ThemeLayerInfo()
            ' The argument array must mirror the parameter order above. Moving Theme would send
            ' each value under the wrong element.
            Dim results() As Object = Me.Invoke("return_Product_List_By_Theme", New Object() {XMin, YMin, XMax, YMax, EPSG, Theme})
            Return CType(results(0),ThemeLayerInfo())
        End Function
        
        Public Overloads Sub return_Product_List_By_ThemeAsync(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer, ByVal Theme As String)
            Me.return_Product_List_By_ThemeAsync(XMin, YMin, XMax, YMax, EPSG, Theme, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy-delegate and InvokeAsync pattern as the other operations, with seven
        ''' parameters because Theme comes before userState.
        ''' </summary>
        Public Overloads Sub return_Product_List_By_ThemeAsync(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double, ByVal EPSG As Integer, ByVal Theme As String, ByVal userState As Object)
            If (Me.return_Product_List_By_ThemeOperationCompleted Is Nothing) Then
                Me.return_Product_List_By_ThemeOperationCompleted = AddressOf Me.Onreturn_Product_List_By_ThemeOperationCompleted
            End If
            Me.InvokeAsync("return_Product_List_By_Theme", New Object() {XMin, YMin, XMax, YMax, EPSG, Theme}, Me.return_Product_List_By_ThemeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises return_Product_List_By_ThemeCompleted only when a handler is attached. Any error
        ''' is carried in the args rather than thrown.
        ''' </summary>
        Private Sub Onreturn_Product_List_By_ThemeOperationCompleted(ByVal arg As Object)
            If (Not (Me.return_Product_List_By_ThemeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent return_Product_List_By_ThemeCompleted(Me, New return_Product_List_By_ThemeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels the pending Async call started with this
        ''' userState. That call's Completed event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL points at a localhost service on port 1024 or higher. The
        ''' constructor and the Url setter use this test to decide when default credentials apply.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A URL of Nothing counts as not local, so the constructor's first call returns False
            ' before any Uri is built.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw, and that exception
            ' reaches the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
