Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ES_Info
    
    ''' <summary>
    ''' Client of the ES_Info service. Its address is the setting BrilaLia_ES_Info_LorleVik.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_IESInfo", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class BasicHttpBinding_IESInfo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The address is read from settings only here, so a settings change made later reaches
        ''' only proxies built afterwards, while Url can still be reassigned on an existing
        ''' instance.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = Global.BrilaLia.My.MySettings.Default.BrilaLia_ES_Info_LorleVik
        End Sub
        
        ''' <summary>
        ''' With Literal use and Wrapped style, the request body is one element named after the
        ''' method, in the tempuri namespace, holding the serialized input. The SOAPAction header
        ''' sent is the first argument.
        ''' </summary>
        <SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/GetRenewalText", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
        Public Function GetRenewalText(ByVal input As CompanyInput) As ES_ReturnInfo
            ' Invoke serializes the input, posts the request to Url and blocks until the reply
            ' arrives. A transport failure or a SOAP fault returned by the service surfaces as an
            ' exception here rather than as a result.
            Dim results() As Object = Me.Invoke("GetRenewalText", New Object() {input})
            ' Element 0 of the returned array is the return value; if the reply carries none, the
            ' cast yields Nothing, so callers must allow for a Nothing result.
            Return CType(results(0),ES_ReturnInfo)
        End Function
        
        ''' <summary>
        ''' Same wrapped literal binding as GetRenewalText, but it sends a VersionInfo under its own
        ''' SOAPAction.
        ''' </summary>
        <SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/GetVersionText", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>  _
        Public Function GetVersionText(ByVal input As VersionInfo) As ES_ReturnInfo
            ' Blocks like GetRenewalText, and errors surface the same way.
            Dim results() As Object = Me.Invoke("GetVersionText", New Object() {input})
            Return CType(results(0),ES_ReturnInfo)
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CompanyInput
        ''' <summary>
        ''' Each property becomes a child element of the request by XmlSerializer; a property left
        ''' Nothing is left out of the message.
        ''' </summary>
        Public Property CompanyName As String
        Public Property LK As String
        Public Property Product As String
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class VersionInfo
        ''' <summary>
        ''' Serialized the same way as CompanyInput, so unset properties are left out of the
        ''' request.
        ''' </summary>
        Public Property Version As String
        Public Property Product As String
        Public Property RingCode As String
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ES_ReturnInfo
        ''' <summary>
        ''' Filled from the reply by XmlSerializer; any element the service does not send stays
        ''' Nothing, so each field needs its own Nothing check.
        ''' </summary>
        Public Property Text As String
        Public Property Title As String
        Public Property URL As String
        Public Property Description As String
    End Class
    
    ''' <summary>
    ''' Event data for the asynchronous GetRenewalText call. The tool-generated code is replaced
    ''' whenever the web reference is updated.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetRenewalTextCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the values returned by the completed call, in the same order as the synchronous
        ''' Invoke result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so instances can only be created inside this assembly, by the code that finishes
        ''' the asynchronous call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ES_ReturnInfo
            Get
                ' Throws the call's error, or InvalidOperationException if it was cancelled,
                ' before the result is read.
                Me.RaiseExceptionIfNecessary
                ' The first results element holds the service's return value.
                Return CType(Me.results(0),ES_ReturnInfo)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for the asynchronous GetVersionText call; unlike the renewal variant it
    ''' stores no returned values, so a handler can only read Error, Cancelled and UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetVersionTextCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Passes the outcome straight to AsyncCompletedEventArgs; there is no results array to
        ''' keep.
        ''' </summary>
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
    
    ''' <summary>
    ''' Completion data for a CheckInformation call, carrying only the error, cancellation flag and
    ''' caller state.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CheckInformationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
End Namespace

Namespace ES_Info
    
    ''' <summary>
    ''' Signatures that handlers of the asynchronous completion events must match.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub GetRenewalTextCompletedEventHandler(ByVal sender As Object, ByVal e As GetRenewalTextCompletedEventArgs)
    
    ''' <summary>
    ''' A handler of this type reads the GetVersionText outcome through the Error and Cancelled
    ''' members of its event data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub GetVersionTextCompletedEventHandler(ByVal sender As Object, ByVal e As GetVersionTextCompletedEventArgs)
    
    ''' <summary>
    ''' Handlers receive CheckInformationCompletedEventArgs, which likewise exposes only the error,
    ''' cancellation flag and user state.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub CheckInformationCompletedEventHandler(ByVal sender As Object, ByVal e As CheckInformationCompletedEventArgs)
End Namespace
