' Holds a normalisation mode and a target level in dB, and builds a display summary from them.
' Changing Mode may first move LeveldB between the Peak and RMS defaults. Both setters also
' announce Summary, because it is computed from the two values.
Imports System.ComponentModel
Imports GaldeLio.Localisation

Public Class NormalisationParams
	Implements INotifyPropertyChanged

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

#Region " Properties "
	''' <summary>What value for normalisation to use.</summary>  
	Public Property Mode() As NormaliseModeEnum
		Get
			Return _Mode
		End Get
		Set(ByVal value As NormaliseModeEnum)
			If Not _Mode.Equals(value) Then
				'--- Re-set LeveldB to the default for the new mode (but only if the current value is also the default for the old mode, to avoid over-riding deliberate choices)
				If (value = NormaliseModeEnum.Peak) And (_Mode = NormaliseModeEnum.RMS) And (LeveldB.Equals(DEFAULT_RMS_DB)) Then LeveldB = DEFAULT_PEAK_DB
				If (value = NormaliseModeEnum.RMS) And (_Mode = NormaliseModeEnum.Peak) And (LeveldB.Equals(DEFAULT_PEAK_DB)) Then LeveldB = DEFAULT_RMS_DB
				'--- Set the new mode
				_Mode = value
				NotifyPropertyChanged("Mode")
				NotifyPropertyChanged("Summary")
			End If
		End Set
	End Property
	Private _Mode As NormaliseModeEnum = NormaliseModeEnum.Disabled

	''' <summary>Level to normalise to, in dB.</summary>
	Public Property LeveldB() As Double
		Get
			Return _LeveldB
		End Get
		Set(ByVal value As Double)
			If Not _LeveldB.Equals(value) Then
				_LeveldB = value
				NotifyPropertyChanged("LeveldB")
				NotifyPropertyChanged("Summary")
			End If
		End Set
	End Property
	Private _LeveldB As Double
#End Region

#Region " New() "
	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByVal mode As NormaliseModeEnum, ByVal levelDb As Double)
		MyBase.New()
		' Mode is set before the level, so the default swap in the Mode setter cannot override the
		' supplied levelDb.
		Me.Mode = mode
		Me.LeveldB = levelDb
	End Sub
#End Region

#Region " Properties "
	Public ReadOnly Property Summary() As String
		Get
			' Disabled shows a not-applicable text; any other mode is formatted with the enum's
			' name and the level.
			Select Case Mode
				Case NormaliseModeEnum.Disabled
					Return Global.GaldeLio.MyriadCore6.My.Resources.GeneralResources.NotApplicableInitialsText
				Case Else
					Return String.Format(My.Resources.MyriadCoreResources.NormaliseTodBText, Common6.EnumFunctions.EnumName(Mode), LeveldB)
			End Select
		End Get
	End Property
#End Region

#Region " ToString() "
	Public Overrides Function ToString() As String
		Return Summary
	End Function
#End Region

#Region " Constants "
	Private Const DEFAULT_PEAK_DB As Double = -4
	Private Const DEFAULT_RMS_DB As Double = -8
#End Region

End Class
