Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ES_Info
    
    ''' <summary>
    ''' Event data for the asynchronous GetRenewalText call. The tool-generated code is replaced
    ''' whenever the web reference is updated.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetRenewalTextCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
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
End Namespace

Namespace ES_Info
    
    ''' <summary>
    ''' Signatures that handlers of the asynchronous completion events must match.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub GetRenewalTextCompletedEventHandler(ByVal sender As Object, ByVal e As GetRenewalTextCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub GetVersionTextCompletedEventHandler(ByVal sender As Object, ByVal e As GetVersionTextCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub CheckInformationCompletedEventHandler(ByVal sender As Object, ByVal e As CheckInformationCompletedEventArgs)
End Namespace
