Option Explicit On

Imports GaldeLio.Common6
Imports System
Imports System.Threading.Tasks
Imports Microsoft.AspNet.SignalR.Client

''' <summary>
''' Represents a subscription to a Line. Typically subscribing to lines is done to monitor the state of a line,
''' such as a Hold Line.
''' Note: All of the Subscribe methods within this file are executed on a background thread inside the TOW server hosting
''' the Line. As such they should be considered "non blocking".
''' </summary>
Public NotInheritable Class ClientLineSubscription
    ''' <summary>
    ''' This value pretty firmly identifies this Line.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Reference As Integer = 0

    ''' <summary>
    ''' The server index of the Device that owns the Line this object represents. This value is first used to identify
    ''' this Line during subscription. The Reference of the device should be used to confirm this device's identity.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ServerDeviceIndex As Integer = -1

    ''' <summary>
    ''' The index of the Line inside its parent device.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DeviceLineIndex As Integer = -1

    ''' <summary>
    ''' Name of the device.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DeviceName As String = ""

    ''' <summary>
    ''' Friendly name of the Line. See Line.Name for more details
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RemoteName As String = ""

    ''' <summary>
    ''' Name set locally in a station config file
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LocalName As String = ""

    ''' <summary>
    ''' The back reference to the Server connection object.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Property Parent As Connection

    ''' <summary>
    ''' The last error string. Not normally used.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastError As String = ""

    ''' <summary>
    ''' The type of Line this object represents.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LineType As HardwareLineTypeEnum

    ''' <summary>
    ''' A colour hint for UI drawing. This is supplied by the Server.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Colour As System.Drawing.Color

    ''' <summary>
    ''' Opaque local use only. This value is never passed to the Server and can be
    ''' used by your local code in any way you see fit.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Tag As Object

    ''' <summary>
    ''' Opaque local use only. This value is never passed to the Server and can be
    ''' used by your local code in any way you see fit.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Tag2 As Object

    ''' <summary>
    ''' Creates a subscription object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates a subscription object and sets its subscription target.
    ''' </summary>
    ''' <param name="newServerDeviceIndex">The server index of the Device that owns the
    ''' Line this object represents.</param>
    ''' <param name="newDeviceLineIndex">The index of the Line inside its parent device.</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef newServerDeviceIndex As Integer, ByRef newDeviceLineIndex As Integer)
        ' The ByRef arguments are only read, so the caller's variables are left unchanged.
        ServerDeviceIndex = newServerDeviceIndex
        DeviceLineIndex = newDeviceLineIndex
    End Sub

    ''' <summary>
    ''' Compares this subscription with another object for equality.
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As ClientLineSubscription = TryCast(obj, ClientLineSubscription)

        If other Is Nothing Then Return False

        'Don't flunk if this hasn't been fully delivered yet.
        If Parent Is Nothing Then Return False
        ' Until both objects have a Parent with a Server, this returns False, even when an object
        ' is compared with itself.
        If Parent.Server Is Nothing Then Return False
        If other.Parent Is Nothing Then Return False
        If other.Parent.Server Is Nothing Then Return False


        ' Equality needs the same server Reference, device index, line index and colour. Names,
        ' LineType, Tag and Tag2 are ignored, so two objects with different local names can still
        ' compare equal.
        If Parent.Server.Reference <> other.Parent.Server.Reference Then Return False
        If ServerDeviceIndex <> other.ServerDeviceIndex Then Return False
        If DeviceLineIndex <> other.DeviceLineIndex Then Return False
        ' Colour is compared with Color's own equality, which checks name and known-colour state
        ' as well as ARGB, so a named colour and the same ARGB value from FromArgb compare
        ' unequal.
        If Not Object.Equals(Colour, other.Colour) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Subscribes to this Line.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Async Function Subscribe() As Task(Of HardwareReturnCodeEnum)
        ___BRDebug.EnterMethod()
        Dim resultCode As HardwareReturnCodeEnum
        Try

            ' Only ServerDeviceIndex is sent, so DeviceLineIndex plays no part in this
            ' subscription.
            resultCode = Await Parent.SubscribeToDeviceAsync(ServerDeviceIndex)
            ' Cleared on success so LastError reflects only the latest attempt.
            LastError = ""

        Catch ex As Exception
            ' Any exception, including one from a missing Parent, is reported and turned into
            ' CommunicationError rather than rethrown, so callers must check the returned code.
            ___BRDebug.ReportError("Subscribing to a Line", ex, True)
            resultCode = HardwareReturnCodeEnum.CommunicationError
            LastError = ex.Message
        End Try
        ___BRDebug.ExitMethod()
        Return resultCode
    End Function

    ''' <summary>
    ''' Subscribes to this Line and requests a state return immediately. This lets you get the current Key status
    ''' of the Line. The resulting status return will come through the Line's StateAvailable event.
    ''' </summary>
    ''' <param name="currentLineState"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Async Function SubscribeWithStateReturn(currentLineState As Boolean) As Task(Of HardwareReturnCodeEnum)
        ___BRDebug.EnterMethod()
        Try

            ' Unlike Subscribe, this call also sends DeviceLineIndex and passes currentLineState
            ' through unchanged.
            Dim resultCode As HardwareReturnCodeEnum = Await Parent.SubscribeWithStateReturnAsync(ServerDeviceIndex, DeviceLineIndex, currentLineState)
            LastError = ""

            Return resultCode

        Catch ex As Exception
            ___BRDebug.ReportError("Subscribing to a Line and returning State", ex, True)
            ' The message is kept before returning, so LastError and the CommunicationError code
            ' describe the same failure.
            LastError = ex.Message
            Return HardwareReturnCodeEnum.CommunicationError
        Finally
            ' Runs on both the success and error returns, so every EnterMethod is matched by an
            ' ExitMethod.
            ___BRDebug.ExitMethod()
        End Try
    End Function


End Class
