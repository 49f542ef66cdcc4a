' Defines the data records exchanged with a SOAP web service and the completion types for its
' asynchronous calls. XmlSerializer maps each plain class onto one shared XML namespace, and every
' value lives in a private field behind a read/write property. Each operation has a delegate
' paired with an AsyncCompletedEventArgs subclass. Code in this assembly builds that subclass from
' the raw results array plus any error or cancel flag. Handlers read the typed value through
' Result, which first rethrows a stored failure and then casts the first element of that array.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace gov.usgs.cr.ags
    
    ''' <summary>
    ''' The attributes map this class to a named type in the service's XML namespace for
    ''' XmlSerializer, mark it serializable at runtime, keep the debugger from stepping into its
    ''' accessors, and make designers open it as code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://gov.usgs.eros/")>  _
    Public Class WMSAttributes
        
        ''' <summary>
        ''' As a value type this field defaults to 0, so a weight element missing from the response
        ''' cannot be told apart from an explicit 0.
        ''' </summary>
        Private weightField As Integer
        
        ''' <summary>
        ''' Long rather than Integer, so scale values above 2,147,483,647 deserialize without
        ''' overflow; like weight, an absent element leaves 0.
        ''' </summary>
        Private zo_scaleField As Long
        
        Private zi_scaleField As Long
        
        ''' <summary>
        ''' Remains Nothing when the response omits the element, so string methods called on wms_url
        ''' would throw NullReferenceException.
        ''' </summary>
        Private wms_urlField As String
        
        ''' <summary>
        ''' Every property in these data classes reads or writes its backing field with no checks;
        ''' XmlSerializer fills only public read/write members, so removing a setter would drop that
        ''' value on deserialization.
        ''' </summary>
        Public Property weight() As Integer
            Get
                Return Me.weightField
            End Get
            Set
                Me.weightField = value
            End Set
        End Property
        
        Public Property zo_scale() As Long
            Get
                Return Me.zo_scaleField
            End Get
            Set
                Me.zo_scaleField = value
            End Set
        End Property
        
        ''' <summary>
        ''' zi_scale and zo_scale are set independently; nothing here checks their relative order or
        ''' range.
        ''' </summary>
        Public Property zi_scale() As Long
            Get
                Return Me.zi_scaleField
            End Get
            Set
                Me.zi_scaleField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The property name is the XML element name, so renaming it without an XmlElement
        ''' attribute changes which element is read and leaves the value Nothing.
        ''' </summary>
        Public Property wms_url() As String
            Get
                Return Me.wms_urlField
            End Get
            Set
                Me.wms_urlField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Maps the same way as WMSAttributes; all six of its members reappear in ProductInfo, so one
    ''' record can be copied into the other member by member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://gov.usgs.eros/")>  _
    Public Class ThemeLayerInfo
        
        ''' <summary>
        ''' All members are strings: an element missing from the XML leaves Nothing, while an empty
        ''' element yields an empty string, and code reading them must handle both.
        ''' </summary>
        Private productidField As String
        
        Private typeField As String
        
        Private productnameField As String
        
        Private metadataurlField As String
        
        Private wmsdisplaymapservicelayerField As String
        
        Private wmsoutlinemapservicelayerField As String
        
        ''' <summary>
        ''' productid is plain text; nothing here ties it to the ids in ProductInfo, DownloadOptions
        ''' or ProductSizeInfo, so matching records across types is left to the caller.
        ''' </summary>
        Public Property productid() As String
            Get
                Return Me.productidField
            End Get
            Set
                Me.productidField = value
            End Set
        End Property
        
        Public Property type() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        Public Property productname() As String
            Get
                Return Me.productnameField
            End Get
            Set
                Me.productnameField = value
            End Set
        End Property
        
        Public Property metadataurl() As String
            Get
                Return Me.metadataurlField
            End Get
            Set
                Me.metadataurlField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The display and outline layer strings are independent; either may be Nothing while the
        ''' other is set.
        ''' </summary>
        Public Property wmsdisplaymapservicelayer() As String
            Get
                Return Me.wmsdisplaymapservicelayerField
            End Get
            Set
                Me.wmsdisplaymapservicelayerField = value
            End Set
        End Property
        
        Public Property wmsoutlinemapservicelayer() As String
            Get
                Return Me.wmsoutlinemapservicelayerField
            End Get
            Set
                Me.wmsoutlinemapservicelayerField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries ThemeLayerInfo's six members plus areaname, resolution, units, acqyear, acqmonth,
    ''' projection, source and status, fourteen string members in all.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://gov.usgs.eros/")>  _
    Public Class ProductInfo
        
        Private productidField As String
        
        Private typeField As String
        
        Private productnameField As String
        
        Private areanameField As String
        
        ''' <summary>
        ''' resolution is text, and parsing it with the current culture can misread it: Double.Parse
        ''' of "30.5" under a comma-decimal culture gives 305, whereas CultureInfo.InvariantCulture
        ''' gives 30.5.
        ''' </summary>
        Private resolutionField As String
        
        ''' <summary>
        ''' units is kept apart from resolution, so the resolution number only has meaning when both
        ''' are read together.
        ''' </summary>
        Private unitsField As String
        
        ''' <summary>
        ''' acqyear and acqmonth are strings, so ordinal ordering puts month "10" before "9";
        ''' convert them to Integer before sorting or comparing.
        ''' </summary>
        Private acqyearField As String
        
        Private acqmonthField As String
        
        Private projectionField As String
        
        ''' <summary>
        ''' source and status are passed through as received; no set of allowed values is enforced
        ''' here.
        ''' </summary>
        Private sourceField As String
        
        Private statusField As String
        
        Private metadataurlField As String
        
        Private wmsdisplaymapservicelayerField As String
        
        Private wmsoutlinemapservicelayerField As String
        
        Public Property productid() As String
            Get
                Return Me.productidField
            End Get
            Set
                Me.productidField = value
            End Set
        End Property
        
        Public Property type() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        Public Property productname() As String
            Get
                Return Me.productnameField
            End Get
            Set
                Me.productnameField = value
            End Set
        End Property
        
        Public Property areaname() As String
            Get
                Return Me.areanameField
            End Get
            Set
                Me.areanameField = value
            End Set
        End Property
        
        Public Property resolution() As String
            Get
                Return Me.resolutionField
            End Get
            Set
                Me.resolutionField = value
            End Set
        End Property
        
        Public Property units() As String
            Get
                Return Me.unitsField
            End Get
            Set
                Me.unitsField = value
            End Set
        End Property
        
        Public Property acqyear() As String
            Get
                Return Me.acqyearField
            End Get
            Set
                Me.acqyearField = value
            End Set
        End Property
        
        Public Property acqmonth() As String
            Get
                Return Me.acqmonthField
            End Get
            Set
                Me.acqmonthField = value
            End Set
        End Property
        
        Public Property projection() As String
            Get
                Return Me.projectionField
            End Get
            Set
                Me.projectionField = value
            End Set
        End Property
        
        Public Property source() As String
            Get
                Return Me.sourceField
            End Get
            Set
                Me.sourceField = value
            End Set
        End Property
        
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        Public Property metadataurl() As String
            Get
                Return Me.metadataurlField
            End Get
            Set
                Me.metadataurlField = value
            End Set
        End Property
        
        Public Property wmsdisplaymapservicelayer() As String
            Get
                Return Me.wmsdisplaymapservicelayerField
            End Get
            Set
                Me.wmsdisplaymapservicelayerField = value
            End Set
        End Property
        
        Public Property wmsoutlinemapservicelayer() As String
            Get
                Return Me.wmsoutlinemapservicelayerField
            End Get
            Set
                Me.wmsoutlinemapservicelayerField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A theme record of three strings; themeid compares as text, so "01" and "1" count as
    ''' different ids.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://gov.usgs.eros/")>  _
    Public Class Themes
        
        Private themeidField As String
        
        Private themenameField As String
        
        Private typeField As String
        
        Public Property themeid() As String
            Get
                Return Me.themeidField
            End Get
            Set
                Me.themeidField = value
            End Set
        End Property
        
        Public Property themename() As String
            Get
                Return Me.themenameField
            End Get
            Set
                Me.themenameField = value
            End Set
        End Property
        
        Public Property type() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One set of format choices for a productid and type; nothing here stops several records from
    ''' sharing the same productid.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://gov.usgs.eros/")>  _
    Public Class DownloadOptions
        
        Private productidField As String
        
        Private typeField As String
        
        ''' <summary>
        ''' outputformat, compressionformat and metadataformat are opaque strings taken as received;
        ''' no list of allowed values is checked.
        ''' </summary>
        Private outputformatField As String
        
        Private compressionformatField As String
        
        Private metadataformatField As String
        
        Public Property productid() As String
            Get
                Return Me.productidField
            End Get
            Set
                Me.productidField = value
            End Set
        End Property
        
        Public Property type() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        Public Property outputformat() As String
            Get
                Return Me.outputformatField
            End Get
            Set
                Me.outputformatField = value
            End Set
        End Property
        
        Public Property compressionformat() As String
            Get
                Return Me.compressionformatField
            End Get
            Set
                Me.compressionformatField = value
            End Set
        End Property
        
        Public Property metadataformat() As String
            Get
                Return Me.metadataformatField
            End Get
            Set
                Me.metadataformatField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Pairs productidformat with mbsqdeg, both as strings, so any size arithmetic must parse
    ''' mbsqdeg first and cope with Nothing when the element is absent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://gov.usgs.eros/")>  _
    Public Class ProductSizeInfo
        
        Private productidformatField As String
        
        Private mbsqdegField As String
        
        Public Property productidformat() As String
            Get
                Return Me.productidformatField
            End Get
            Set
                Me.productidformatField = value
            End Set
        End Property
        
        Public Property mbsqdeg() As String
            Get
                Return Me.mbsqdegField
            End Get
            Set
                Me.mbsqdegField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One name/value pair; the attribute completions below return arrays of arrays of these.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://gov.usgs.eros/")>  _
    Public Class CustomAttributes
        
        ''' <summary>
        ''' Both halves are strings, so numbers or flags arrive as text, and nothing prevents the
        ''' same AttribName from appearing twice in one group.
        ''' </summary>
        Private attribNameField As String
        
        Private attribValueField As String
        
        Public Property AttribName() As String
            Get
                Return Me.attribNameField
            End Get
            Set
                Me.attribNameField = value
            End Set
        End Property
        
        Public Property AttribValue() As String
            Get
                Return Me.attribValueField
            End Get
            Set
                Me.attribValueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Pairs MetaURL with SeamlessName; instances arrive as the array returned through
    ''' return_Meta_URLsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://gov.usgs.eros/")>  _
    Public Class MetaAttributes
        
        Private metaURLField As String
        
        Private seamlessNameField As String
        
        Public Property MetaURL() As String
            Get
                Return Me.metaURLField
            End Get
            Set
                Me.metaURLField = value
            End Set
        End Property
        
        Public Property SeamlessName() As String
            Get
                Return Me.seamlessNameField
            End Get
            Set
                Me.seamlessNameField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Signature for the return_WMS_URLs completion handler: sender is the object that raised the
    ''' event, and e carries the typed result or the failure.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_WMS_URLsCompletedEventHandler(ByVal sender As Object, ByVal e As return_WMS_URLsCompletedEventArgs)
    
    ''' <summary>
    ''' Wraps one finished asynchronous call: the base class keeps the error, the cancel flag and
    ''' userState, and this subclass adds the raw results.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_WMS_URLsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the call's return values; only element 0 is ever read, as the operation's single
        ''' return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend limits construction to this assembly; userState is the token supplied when the
        ''' call was started, which lets a handler tell overlapping calls apart.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Raises before casting: RaiseExceptionIfNecessary throws TargetInvocationException
        ''' wrapping Error when one was stored, or InvalidOperationException when Cancelled is True,
        ''' so Result never hands back data from a failed call.
        ''' </summary>
        Public ReadOnly Property Result() As WMSAttributes()
            Get
                Me.RaiseExceptionIfNecessary
                ' CType from Object is a plain cast: Nothing in element 0 gives Nothing, a
                ' different array type throws InvalidCastException, and an empty results array
                ' throws IndexOutOfRangeException.
                Return CType(Me.results(0),WMSAttributes())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for the return_WMS_URLs_ORTHO completion, which yields the same
    ''' WMSAttributes() shape as return_WMS_URLs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_WMS_URLs_ORTHOCompletedEventHandler(ByVal sender As Object, ByVal e As return_WMS_URLs_ORTHOCompletedEventArgs)
    
    ''' <summary>
    ''' Behaves the same as return_WMS_URLsCompletedEventArgs; only the event differs, so handlers
    ''' can share code that takes a WMSAttributes array.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_WMS_URLs_ORTHOCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as the other completion args: results(0) is the return value, and any
        ''' further elements are never read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Checking e.Error and e.Cancelled first avoids the exception this getter throws on
        ''' failure or cancellation.
        ''' </summary>
        Public ReadOnly Property Result() As WMSAttributes()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),WMSAttributes())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for the return_Meta_URLs completion, whose result is a MetaAttributes
    ''' array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_Meta_URLsCompletedEventHandler(ByVal sender As Object, ByVal e As return_Meta_URLsCompletedEventArgs)
    
    ''' <summary>
    ''' Completion args for return_Meta_URLs; construction and failure handling match the WMS
    ''' variants.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_Meta_URLsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' An empty array and Nothing are distinct outcomes, and the cast passes either through
        ''' unchanged, so a handler tests for both before indexing.
        ''' </summary>
        Public ReadOnly Property Result() As MetaAttributes()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),MetaAttributes())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for return_Attribute_List, the only completion here whose result is a flat
    ''' String array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_Attribute_ListCompletedEventHandler(ByVal sender As Object, ByVal e As return_Attribute_ListCompletedEventArgs)
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_Attribute_ListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns the stored array itself, so a caller that modifies it also changes the array
        ''' held by these args.
        ''' </summary>
        Public ReadOnly Property Result() As String()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for return_Attributes; this completion and its Ortho, Elevation and
    ''' LandCover variants all deliver CustomAttributes()().
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_AttributesCompletedEventHandler(ByVal sender As Object, ByVal e As return_AttributesCompletedEventArgs)
    
    ''' <summary>
    ''' Args for return_Attributes; the result is jagged, an array whose elements are themselves
    ''' CustomAttributes arrays.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_AttributesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Inner arrays may differ in length or be Nothing; for example, with two inner arrays of
        ''' three pairs each, Result(1)(2).AttribValue reads the third pair of the second group.
        ''' </summary>
        Public ReadOnly Property Result() As CustomAttributes()()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CustomAttributes()())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for return_Attributes_Ortho, which shares the jagged CustomAttributes
    ''' result shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_Attributes_OrthoCompletedEventHandler(ByVal sender As Object, ByVal e As return_Attributes_OrthoCompletedEventArgs)
    
    ''' <summary>
    ''' Behaves the same as return_AttributesCompletedEventArgs, so one helper taking
    ''' CustomAttributes()() can process either result.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_Attributes_OrthoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Each read of Result repeats the failure check and the cast; keeping the returned array
        ''' in a local avoids doing both again.
        ''' </summary>
        Public ReadOnly Property Result() As CustomAttributes()()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CustomAttributes()())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for return_Attributes_Elevation, again with the jagged CustomAttributes
    ''' result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_Attributes_ElevationCompletedEventHandler(ByVal sender As Object, ByVal e As return_Attributes_ElevationCompletedEventArgs)
    
    ''' <summary>
    ''' Completion args for return_Attributes_Elevation; construction and Result mirror the other
    ''' attribute variants.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_Attributes_ElevationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Nothing here fixes a common width, so loops take their bounds from each inner array's
        ''' own Length.
        ''' </summary>
        Public ReadOnly Property Result() As CustomAttributes()()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CustomAttributes()())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for return_Attributes_LandCover.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_Attributes_LandCoverCompletedEventHandler(ByVal sender As Object, ByVal e As return_Attributes_LandCoverCompletedEventArgs)
    
    ''' <summary>
    ''' The last of the four attribute variants; e.Result has the same jagged shape and the same
    ''' failure rules.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_Attributes_LandCoverCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CustomAttributes()()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CustomAttributes()())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for return_Product_Size_Info, which delivers ProductSizeInfo records.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_Product_Size_InfoCompletedEventHandler(ByVal sender As Object, ByVal e As return_Product_Size_InfoCompletedEventArgs)
    
    ''' <summary>
    ''' Completion args whose Result is a ProductSizeInfo array, one element per
    ''' productidformat/mbsqdeg pair returned.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_Product_Size_InfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ProductSizeInfo()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ProductSizeInfo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for return_Download_Options.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_Download_OptionsCompletedEventHandler(ByVal sender As Object, ByVal e As return_Download_OptionsCompletedEventArgs)
    
    ''' <summary>
    ''' Completion args whose Result lists DownloadOptions records, several of which may share a
    ''' productid.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_Download_OptionsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DownloadOptions()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DownloadOptions())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for return_Themes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_ThemesCompletedEventHandler(ByVal sender As Object, ByVal e As return_ThemesCompletedEventArgs)
    
    ''' <summary>
    ''' Completion args whose Result is a Themes array.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_ThemesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Cancellation shows up here as InvalidOperationException, not as an empty array, so a
        ''' handler whose call may be cancelled tests e.Cancelled first.
        ''' </summary>
        Public ReadOnly Property Result() As Themes()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Themes())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for return_Product_Info, which delivers the full fourteen-member
    ''' ProductInfo records.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_Product_InfoCompletedEventHandler(ByVal sender As Object, ByVal e As return_Product_InfoCompletedEventArgs)
    
    ''' <summary>
    ''' Completion args whose Result is a ProductInfo array.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_Product_InfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ProductInfo()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ProductInfo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for return_Product_List_By_Theme, which yields the narrower ThemeLayerInfo
    ''' records rather than ProductInfo.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub return_Product_List_By_ThemeCompletedEventHandler(ByVal sender As Object, ByVal e As return_Product_List_By_ThemeCompletedEventArgs)
    
    ''' <summary>
    ''' The last completion args type; its Result is a ThemeLayerInfo array.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class return_Product_List_By_ThemeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' An exception thrown here is the stored failure wrapped in TargetInvocationException, and
        ''' its InnerException holds the underlying error.
        ''' </summary>
        Public ReadOnly Property Result() As ThemeLayerInfo()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ThemeLayerInfo())
            End Get
        End Property
    End Class
End Namespace
