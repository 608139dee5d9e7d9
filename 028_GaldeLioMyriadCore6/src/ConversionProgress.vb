Imports System.Threading
''' <summary>
''' indicates the current status and progress of conversion operations
''' </summary>
Public Class ConversionProgress

    ''' <summary>
    ''' gets or sets number representing progress of conversion (0-100)
    ''' </summary>
    Public Property Progress As Integer
        Get
            Return _Progress
        End Get
        Set
            If Value <> _Progress Then
                _Progress = Value
                ' Signals only on a real change, so waiters wake for new values, not repeated
                ' identical ones.
                _ChangeEvent.Set()
            End If
        End Set
    End Property
    Private _Progress As Integer

    ''' <summary>
    ''' gets or sets the current status of conversion
    ''' </summary>
    Public Property Status As ConversionStatusEnum
        Get
            Return _Status
        End Get
        Set
            If Value <> _Status Then
                _Status = Value
                _ChangeEvent.Set()
            End If
        End Set
    End Property
    Private _Status As ConversionStatusEnum = ConversionStatusEnum.Queued

    ''' <summary>
    ''' Manual reset: stays signalled until WaitForChange resets it, so a change made before the
    ''' wait began is still seen.
    ''' </summary>
    Private _ChangeEvent As ManualResetEvent = New ManualResetEvent(False)

    '######## EXTRA FOR ENTITY MATCHING
    ''' <summary>
    ''' the GUID for the conversion request
    ''' </summary>
    Public Property GUID As Guid = Guid.NewGuid

    ''' <summary>
    ''' Returns on a change or after the timeout without saying which, and always resets the
    ''' event; callers should re-read Progress and Status.
    ''' </summary>
    Friend Sub WaitForChange(timeout As TimeSpan)
        _ChangeEvent.WaitOne(timeout)
        _ChangeEvent.Reset()
    End Sub

End Class
