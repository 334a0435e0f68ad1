Option Explicit On 
Namespace Plugins.Logging

''' <summary>
''' A loggable exception.
''' </summary>
''' <remarks>
''' <b>Changes in 1.3.0:</b> Added.
''' </remarks>
Public NotInheritable Class LoggableException
    Inherits Exception
    ''' <summary>
    ''' All eight fields are set once, in the constructor, and have no setters, so an instance never
    ''' changes after creation.
    ''' </summary>
    Private _Importance As LoggingPlugin.ErrorImportance
    Private _Type As LoggingPlugin.ErrorType
    ''' <summary>
    ''' Exposed as ErrorSource, since Exception already has a String Source property that a Source
    ''' property here would hide.
    ''' </summary>
    Private _Source As LoggingPlugin.ErrorSource
    ''' <summary>
    ''' Brackets are needed because Event is a Visual Basic keyword.
    ''' </summary>
    Private _Event As String
    Private _InfoOrTip As String
    Private _Code As Integer
    Private _Plugin As String
    Private _PC As String
    ''' <summary>
    ''' Creates a new instance of <see cref="LoggableException"/>.
    ''' </summary>
    ''' <param name="Importance">The errors importance.</param>
    ''' <param name="Type">The errors type.</param>
    ''' <param name="Source">The errors source.</param>
    ''' <param name="Event">The errors event message.</param>
    ''' <param name="InfoOrTip">The errors info/tip.</param>
    ''' <param name="Code">The errors code.</param>
    ''' <param name="Plugin">The errors origination plugins name.</param>
    ''' <param name="PC">The PCs name/number which generated this error.</param>
    ''' <remarks>
    ''' <b>Changes in 1.3.0:</b> Added.
    ''' </remarks>
    Public Sub New(ByVal Importance As LoggingPlugin.ErrorImportance, ByVal Type As LoggingPlugin.ErrorType, ByVal Source As LoggingPlugin.ErrorSource, ByVal [Event] As String, ByVal InfoOrTip As String, ByVal Code As Integer, ByVal Plugin As String, ByVal PC As String)
        ' No message is passed, so Message keeps the framework default text; the log text lives
        ' only in Event.
        MyBase.New()

        ' Values are stored as given: Nothing strings stay Nothing, and any Integer, including
        ' zero or negative, is accepted as Code.
        _Importance = Importance
        _Type = Type
        _Source = Source
        _Event = [Event]
        _InfoOrTip = InfoOrTip
        _Code = Code
        _Plugin = Plugin
        _PC = PC
    End Sub

    ''' <summary>
    ''' The error's importance.
    ''' </summary>
    ''' <remarks>
    ''' <b>Changes in 1.3.0:</b> Added.
    ''' </remarks>
    Public ReadOnly Property Importance() As LoggingPlugin.ErrorImportance
        Get
            Return _Importance
        End Get
    End Property

    ''' <summary>
    ''' The error's type.
    ''' </summary>
    ''' <remarks>
    ''' <b>Changes in 1.3.0:</b> Added.
    ''' </remarks>
    Public ReadOnly Property Type() As LoggingPlugin.ErrorType
        Get
            Return _Type
        End Get
    End Property
    ''' <summary>
    ''' The error's source.
    ''' </summary>
    ''' <remarks>
    ''' <b>Changes in 1.3.0:</b> Added.
    ''' </remarks>
    Public ReadOnly Property ErrorSource() As LoggingPlugin.ErrorSource
        Get
            ' This holds the logging category, not the String Exception.Source, which stays unset
            ' unless the exception is thrown.
            Return _Source
        End Get
    End Property
    ''' <summary>
    ''' The error's event message.
    ''' </summary>
    ''' <remarks>
    ''' <b>Changes in 1.3.0:</b> Added.
    ''' </remarks>
    Public ReadOnly Property [Event]() As String
        Get
            Return _Event
        End Get
    End Property

    ''' <summary>
    ''' The error info or tip.
    ''' </summary>
    ''' <remarks>
    ''' <b>Changes in 1.3.0:</b> Added.
    ''' </remarks>
    Public ReadOnly Property InfoOrTip() As String
        Get
            Return _InfoOrTip
        End Get
    End Property

    ''' <summary>
    ''' The error code.
    ''' </summary>
    ''' <remarks>
    ''' <b>Changes in 1.3.0:</b> Added.
    ''' </remarks>
    Public ReadOnly Property Code() As Integer
        Get
            Return _Code
        End Get
    End Property

    ''' <summary>
    ''' The name of the plugin which tries to create this error.
    ''' </summary>
    ''' <remarks>
    ''' <b>Changes in 1.3.0:</b> Added.
    ''' </remarks>
    Public ReadOnly Property Plugin() As String
        Get
            Return _Plugin
        End Get
    End Property

    ''' <summary>
    ''' The PC which tries to create this error.
    ''' </summary>
    ''' <remarks>
    ''' <b>Changes in 1.3.0:</b> Added.
    ''' </remarks>
    Public ReadOnly Property PC() As String
        Get
            Return _PC
        End Get
    End Property

End Class
End Namespace
