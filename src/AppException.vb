''' <summary>
''' Exception carrying an event id, a severity, a severity state and a category. Its constructors
''' chain into one of two that set the fields. CreateAppException wraps any exception, and
''' GetAllMessages flattens the message chain into one string.
''' </summary>
Public Class AppException
    Inherits Exception

    Private _IdEvent As Integer
    ''' <summary>
    ''' Every constructor overwrites these defaults, so a built instance never keeps the -1
    ''' severity.
    ''' </summary>
    Private _Type As ExceptionTypeEnum = ExceptionTypeEnum.Critical
    Private _Severity As Integer = -1
    Private _SeverityState As Integer

    Public ReadOnly Property IdEvent() As Integer
        Get
            Return _IdEvent
        End Get
    End Property
    Public ReadOnly Property Type() As ExceptionTypeEnum
        Get
            Return _Type
        End Get
    End Property
    Public ReadOnly Property Severity() As Integer
        Get
            Return _Severity
        End Get
    End Property
    Public ReadOnly Property SeverityState() As Integer
        Get
            Return _SeverityState
        End Get
    End Property

    Public Sub New(ByVal msg As String)
        ' The short constructors fix severity 16 and state 0 but label the type Error, not the
        ' Critical that severity 16 gets from the severity-based constructor.
        Me.New(msg, 0, 16, 0, ExceptionTypeEnum.Error, Nothing)
    End Sub

    Public Sub New(ByVal msg As String, ByVal innerException As Exception)
        Me.New(msg, 0, 16, 0, ExceptionTypeEnum.Error, innerException)
    End Sub

    Public Sub New(ByVal msg As String, ByVal id As Integer, ByVal innerException As Exception)
        Me.New(msg, id, 16, 0, ExceptionTypeEnum.Error, innerException)
    End Sub

    Public Sub New(ByVal msg As String, ByVal id As Integer)
        Me.New(msg, id, 16, 0, ExceptionTypeEnum.Error, Nothing)
    End Sub

    Public Sub New(ByVal msg As String, ByVal id As Integer, ByVal severity As Integer, ByVal severityState As Integer, ByVal innerException As Exception)
        ' Type follows severity: below 10 is Info, 10 to 14 Warning, 15 and up Critical, so
        ' severity 12 gives Warning.
        Me.New(
            msg,
            id,
            severity,
            severityState,
            IIf(severity < 10, ExceptionTypeEnum.Info, IIf(severity < 15, ExceptionTypeEnum.Warning, ExceptionTypeEnum.Critical)),
            innerException)
    End Sub

    Public Sub New(ByVal ex As Exception)
        ' Only the message and inner exception of ex are copied, so ex itself is not placed in the
        ' inner chain; the result is always severity 16 and Critical.
        MyBase.New(ex.Message, ex.InnerException)

        _Severity = 16
        _SeverityState = 0
        _IdEvent = 0
        _Type = ExceptionTypeEnum.Critical

    End Sub

    Public Sub New(ByVal msg As String, ByVal id As Integer, ByVal severity As Integer, ByVal severityState As Integer, ByVal type As ExceptionTypeEnum, ByVal innerException As Exception)
        MyBase.New(msg, innerException)

        _IdEvent = id
        _Severity = severity
        _SeverityState = severityState
        _Type = type

    End Sub

    ''' <summary>
    ''' Joins the messages of this exception and every inner one, outermost first, with CRLF
    ''' between; an outer "A" over an inner "B" gives "A", CRLF, "B".
    ''' </summary>
    Public Function GetAllMessages() As String

        Dim message As String = Me.Message

        If Me.InnerException IsNot Nothing Then
            message = GetInnerExceptionMessage(Me.InnerException, message)
        End If

        Return message
    End Function

    Private Shared Function GetInnerExceptionMessage(ByVal ex As Exception, ByVal message As String) As String

        message &= vbCrLf & ex.Message

        If ex.InnerException IsNot Nothing Then
            message = GetInnerExceptionMessage(ex.InnerException, message)
        End If

        Return message
    End Function

    ''' <summary>
    ''' Returns Nothing for Nothing and an existing AppException unchanged, so wrapping twice adds
    ''' no extra layer.
    ''' </summary>
    Public Shared Function CreateAppException(ByVal ex As Exception) As AppException

        If ex Is Nothing Then
            Return Nothing
        ElseIf TypeOf (ex) Is AppException Then
            Return ex
        Else
            Return New AppException(ex)
        End If
    End Function

End Class
