''' <summary>
''' Typed result wrappers over ResultBase for Boolean, TimeSpan, DateTime, Double, Guid, Integer, a
''' generic value and any object. Each class pairs a Result value with the failure message and
''' exception that ResultBase takes. Constructors set Result alone, set it with a FailMessage, or
''' pass an exception, with or without a message, to the base. The copy constructor hands the source
''' to the base constructor and copies Result only when the source is the same result type. ToString
''' puts the value and a space ahead of the base text.
''' </summary>
Public Class BooleanResult
    Inherits ResultBase
    ''' <summary>
    ''' Factory shortcuts; each call returns a new instance rather than a shared one.
    ''' </summary>
    Public Shared Function TrueResult() As BooleanResult
        Return New BooleanResult(True)
    End Function

    Public Shared Function FalseResult() As BooleanResult
        Return New BooleanResult(False)
    End Function

    Public Property Result As Boolean

  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Result is copied only when fromResult is itself a BooleanResult; an IntegerResult holding 5
  ''' leaves Result at False.
  ''' </summary>
  Public Sub New(fromResult As ResultBase)
    MyBase.New(fromResult)
    Dim Ob = TryCast(fromResult, BooleanResult)
    If Ob IsNot Nothing Then
      Me.Result = Ob.Result
    End If
  End Sub

  Public Sub New(result As Boolean)
    MyBase.New()
    Me.Result = result
  End Sub

  ''' <summary>
  ''' The message is assigned after the parameterless base constructor, whereas the (failMessage,
  ''' ex) overloads hand it to the base.
  ''' </summary>
  Public Sub New(result As Boolean, failMessage As String)
    MyBase.new()
    Me.Result = result
    Me.FailMessage = failMessage
  End Sub

  ''' <summary>
  ''' Result can be True while a message and exception are also stored; nothing here ties success to
  ''' the absence of an exception.
  ''' </summary>
  Public Sub New(result As Boolean, failMessage As String, ex As Exception)
    MyBase.New(failMessage, ex)
    Me.Result = result
  End Sub

  Public Sub New(result As Boolean, ex As Exception)
    MyBase.New(ex)
    Me.Result = result
  End Sub

  Public Sub New(failMessage As String, ex As Exception)
    MyBase.New(failMessage, ex)
  End Sub

  Public Sub New(ex As Exception)
    MyBase.New(ex)
  End Sub
  Public Overrides Function ToString() As String
    ' Output is the value, one space, then the base ToString, so False gives "False " followed by
    ' whatever ResultBase prints.
    Return String.Format("{0} ", Me.Result.ToString(System.Globalization.CultureInfo.InvariantCulture)) & MyBase.ToString
  End Function
End Class
Public Class TimeSpanResult
    Inherits ResultBase
    Public Property Result As TimeSpan
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Same rule as BooleanResult: a source of another result type leaves Result at TimeSpan.Zero.
    ''' </summary>
    Public Sub New(fromResult As ResultBase)
        MyBase.New(fromResult)
        Dim Ob As TimeSpanResult = TryCast(fromResult, TimeSpanResult)
        If Ob IsNot Nothing Then
            Me.Result = Ob.Result
        End If
    End Sub
    Public Sub New(result As TimeSpan)
        MyBase.New()
        Me.Result = result
    End Sub

  Public Sub New(result As TimeSpan, failMessage As String)
    MyBase.new()
    Me.Result = result
    Me.FailMessage = failMessage
  End Sub

  Public Sub New(result As TimeSpan, failMessage As String, ex As Exception)
    MyBase.New(failMessage, ex)
    Me.Result = result
  End Sub

  Public Sub New(result As TimeSpan, ex As Exception)
    MyBase.New(ex)
    Me.Result = result
  End Sub

  Public Sub New(ex As Exception)
    MyBase.New(ex)

  End Sub

  Public Sub New(failMessage As String, ex As Exception)
    MyBase.New(failMessage, ex)
  End Sub

  Public Overrides Function ToString() As String
    ' TimeSpan.ToString without a format uses the constant format, so 1 hour 30 minutes prints as
    ' "01:30:00 ".
    Return String.Format("{0} ", Me.Result.ToString) & MyBase.ToString
  End Function

End Class
Public Class DateTimeResult
    Inherits ResultBase
    Public Property Result As DateTime

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(fromResult As ResultBase)
        MyBase.New(fromResult)
        ' DateTime is a value type, so the copied Result keeps its ticks and Kind.
        Dim Ob As DateTimeResult = TryCast(fromResult, DateTimeResult)
        If Ob IsNot Nothing Then
            Me.Result = Ob.Result
        End If
    End Sub

    Public Sub New(result As DateTime)
        MyBase.New()
        Me.Result = result

    End Sub

    Public Sub New(result As DateTime, failMessage As String)
        MyBase.new()
        Me.Result = result
        Me.FailMessage = failMessage
    End Sub

    Public Sub New(result As DateTime, ex As Exception)
        MyBase.New(ex)
        Me.Result = result
    End Sub

    Public Sub New(ex As Exception)
        MyBase.New(ex)

    End Sub

    Public Sub New(failMessage As String, ex As Exception)
        MyBase.New(failMessage, ex)
    End Sub

    Public Overrides Function ToString() As String
        ' The invariant culture gives month/day/year with 24-hour time, so the text does not
        ' change with the current culture.
        Return String.Format("{0} ", Me.Result.ToString(System.Globalization.CultureInfo.InvariantCulture)) & MyBase.ToString
    End Function

End Class
Public Class DoubleResult
    Inherits ResultBase
    Public Property Result As Double
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(fromResult As ResultBase)
        MyBase.New(fromResult)
        ' A source of another result type leaves Result at 0.0.
        Dim Ob As DoubleResult = TryCast(fromResult, DoubleResult)
        If Ob IsNot Nothing Then
            Me.Result = Ob.Result
        End If
    End Sub

    Public Sub New(result As Double)
        MyBase.New()
        Me.Result = result
    End Sub

    Public Sub New(result As Double, failMessage As String)
        MyBase.new()
        Me.Result = result
        Me.FailMessage = failMessage
  End Sub

  Public Sub New(result As Double, failMessage As String, ex As Exception)
    MyBase.New(failMessage, ex)
    Me.Result = result
  End Sub

  Public Sub New(result As Double, ex As Exception)
    MyBase.New(ex)
    Me.Result = result
  End Sub

  Public Sub New(ex As Exception)
    MyBase.New(ex)

  End Sub

  Public Sub New(failMessage As String, ex As Exception)
    MyBase.New(failMessage, ex)
  End Sub

  Public Overrides Function ToString() As String
    ' The invariant culture always uses a dot as the decimal separator, so 2.5 prints as "2.5 "
    ' even under a culture that writes 2,5.
    Return String.Format("{0} ", Me.Result.ToString(System.Globalization.CultureInfo.InvariantCulture)) & MyBase.ToString
  End Function

End Class
Public Class EnumResult(Of T)
    Inherits ResultBase
    ''' <summary>
    ''' Value is private and set only by constructors; callers read it through Result and
    ''' ResultString.
    ''' </summary>
    Private Property Value As T
    Public ReadOnly Property Result As T
        Get
            Return Me.Value
        End Get
    End Property
    Public ReadOnly Property ResultString As String
        Get
            ' For an enum T, ToString gives the member name, or the number when the value matches
            ' no member.
            Return Me.Value.ToString
        End Get
    End Property
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(fromResult As ResultBase)
        MyBase.New(fromResult)
        ' The cast needs the same closed generic type, so EnumResult(Of A) never copies Value into
        ' EnumResult(Of B).
        Dim Ob As EnumResult(Of T) = TryCast(fromResult, EnumResult(Of T))
        If Ob IsNot Nothing Then
            Me.Value = Ob.Result
        End If
    End Sub


    Public Sub New(value As T)
        MyBase.new()
        Me.Value = value
    End Sub

    Public Sub New(value As T, failMessage As String)
        MyBase.new()
        Me.Value = value
        Me.FailMessage = failMessage
    End Sub

    Public Sub New(value As T, ex As Exception)
        MyBase.New(ex)
        Me.Value = value
    End Sub

    Public Sub New(ex As Exception)
        MyBase.New(ex)
    End Sub

    Public Sub New(failMessage As String, ex As Exception)
        MyBase.New(failMessage, ex)
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("{0} ", Me.Value.ToString) & MyBase.ToString
    End Function
End Class
Public Class GuidResult
    Inherits ResultBase

    Public Property Result As Guid
    ''' <summary>
    ''' No constructor here sets RelatedGuids, and the copy constructor does not carry it over, so
    ''' it stays Nothing until a caller assigns it.
    ''' </summary>
    Public Property RelatedGuids As List(Of Guid)
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(fromResult As ResultBase)
        MyBase.New(fromResult)
        Dim Ob As GuidResult = TryCast(fromResult, GuidResult)
        If Ob IsNot Nothing Then
            Me.Result = Ob.Result
        End If

    End Sub

    Public Sub New(result As Guid)
        MyBase.New()
        Me.Result = result
    End Sub

    Public Sub New(ex As Exception)
        MyBase.new(ex)

    End Sub

    Public Sub New(failMessage As String, ex As Exception)
        MyBase.New(failMessage, ex)
    End Sub

    Public Sub New(result As Guid, failMessage As String)
        MyBase.new()
        Me.Result = result
        Me.FailMessage = failMessage
    End Sub

    Public Sub New(result As Guid, ex As Exception)
        MyBase.New(ex)
        Me.Result = result
    End Sub


    Public Overrides Function ToString() As String
        ' Guid.ToString gives 32 hex digits in hyphen-separated groups, followed by a space and
        ' the base text.
        Return String.Format("{0} ", Me.Result.ToString) & MyBase.ToString
    End Function
End Class
Public Class IntegerResult
    Inherits ResultBase

    Public Property Result As Integer
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(fromResult As ResultBase)
        MyBase.New(fromResult)
        ' A source of another result type leaves Result at 0.
        Dim Ob As IntegerResult = TryCast(fromResult, IntegerResult)
        If Ob IsNot Nothing Then
            Me.Result = Ob.Result
        End If
    End Sub

    Public Sub New(result As Integer)
        MyBase.New()
        Me.Result = result
    End Sub

    Public Sub New(result As Integer, failMessage As String)
        MyBase.new()
        Me.Result = result
        Me.FailMessage = failMessage
    End Sub

    Public Sub New(result As Integer, ex As Exception)
        MyBase.New(ex)
        Me.Result = result
    End Sub

    Public Sub New(ex As Exception)
        MyBase.New(ex)
    End Sub

    Public Sub New(failMessage As String, ex As Exception)
        MyBase.New(failMessage, ex)
    End Sub

    Public Overrides Function ToString() As String
        ' The invariant culture uses no group separators, so -1234 prints as "-1234 ".
        Return String.Format("{0} ", Me.Result.ToString(System.Globalization.CultureInfo.InvariantCulture)) & MyBase.ToString
    End Function
End Class
Public Class ObjectResult(Of T)
    Inherits ResultBase

    Public Property Result As T

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(result As T)
    MyBase.New()
    Me.Result = result
  End Sub

  ''' <summary>
  ''' Unlike the other classes, this copy constructor never copies Result, even from an ObjectResult
  ''' of the same T, so Result stays at its default.
  ''' </summary>
  Public Sub New(fromResult As ResultBase)
    MyBase.New(fromResult)
  End Sub

  Public Sub New(result As T, failMessage As String)
    MyBase.new
    Me.Result = result
    Me.FailMessage = failMessage
  End Sub

  ''' <summary>
  ''' A failed result: Result stays at its default.
  ''' </summary>
  Public Sub New(failMessage As String)
    MyBase.New()
    Me.FailMessage = failMessage
  End Sub

  Public Sub New(ex As Exception)
    MyBase.New(ex)

  End Sub

  Public Sub New(failMessage As String, ex As Exception)
    MyBase.New(failMessage, ex)
  End Sub

  ''' <summary>
  ''' The message and exception go to the base, and Result is stored afterwards.
  ''' </summary>
  Public Sub New(result As T, failMessage As String, ex As Exception)
    MyBase.New(failMessage, ex)
    Me.Result = result
  End Sub

  Public Sub New(result As T, ex As Exception)
    MyBase.New(ex)
    Me.Result = result
  End Sub


  Public Overrides Function ToString() As String
    Dim MyFail As String = MyBase.ToString
    ' A Nothing Result becomes an empty string. The base text is added after " : " only when
    ' non-empty, since VB compares Nothing as empty. Result "abc" with base text " failed " gives
    ' "abc  : failed".
    Return String.Format("{0} ", If(Me.Result, "")) & If(MyFail > "", " : " & MyFail.Trim, "")
  End Function

End Class
