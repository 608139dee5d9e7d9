' Passes audio through as a sample provider, but once the clock reaches a retain point it holds
' back the rest of the source instead of returning it. On later reads the held samples are mixed
' at MixVolume over the start of the new source audio. After Finish they are drained without
' reading the source. Callers set SourceProvider, call BeginFile for each file to set the clock
' and retain point, call Read repeatedly, then call Finish to flush and Clear to reset.
' CurrentTime advances only on the retain-or-mix path.
Imports NAudio.Wave
Imports System.Buffers
Imports GaldeLio.Common6

Public Class RetainAndMixProvider
	Implements ISampleProvider
#Region "Constructor"
	Public Sub New()
	End Sub
#End Region
#Region "Private Member Variables"
	''' <summary>
	''' Interleaved samples held back, waiting to be mixed into later audio or flushed.
	''' </summary>
	Private _retained As New List(Of Single)
#Region "Public Properties"
	Private _Retain As Boolean
	Public ReadOnly Property Retain() As Boolean
		Get
			Return _Retain
		End Get
	End Property
	Private _RetainFrom As TimeSpan?
	Public ReadOnly Property RetainFrom() As TimeSpan?
		Get
			Return _RetainFrom
		End Get
	End Property
	Private _RetainedTime As TimeSpan
	Public ReadOnly Property RetainedTime As TimeSpan
		Get
			Return _RetainedTime
		End Get
	End Property
	Private _MixVolume As Single
	Public Property MixVolume() As Single
		Get
			Return _MixVolume
		End Get
		Set(value As Single)
			_MixVolume = value
		End Set
	End Property
	Private _SourceProvider As ISampleProvider
	Public Property SourceProvider() As ISampleProvider
		Get
			Return _SourceProvider
		End Get
		Set(value As ISampleProvider)
			_SourceProvider = value
		End Set
	End Property
	Public ReadOnly Property WaveFormat As WaveFormat Implements ISampleProvider.WaveFormat
		Get
			Return SourceProvider.WaveFormat
		End Get
	End Property
	Private _CurrentTime As TimeSpan
	Public ReadOnly Property CurrentTime() As TimeSpan
		Get
			Return _CurrentTime
		End Get
	End Property
	Private _IsFlushing As Boolean
	Public ReadOnly Property IsFlushing As Boolean
		Get
			Return _IsFlushing
		End Get
	End Property
#End Region
#End Region

#Region "Public Methods"
	Public Sub Clear()
		_retained.Clear()
		_CurrentTime = TimeSpan.Zero
		_RetainFrom = Nothing
		_Retain = False
	End Sub
	Public Sub Finish()
		_IsFlushing = True
	End Sub
	Public Sub BeginFile(startTime As TimeSpan, retainFrom As TimeSpan?)
		_CurrentTime = startTime
		' TimeSpan.MinValue is accepted as a marker meaning retain from zero; a missing value or
		' any other negative value turns retention off.
		_Retain = retainFrom.HasValue AndAlso (retainFrom.Value >= TimeSpan.Zero OrElse retainFrom.Value = TimeSpan.MinValue)
		If _Retain Then
			If retainFrom.Value = TimeSpan.MinValue Then
				_RetainFrom = TimeSpan.Zero
			Else
				_RetainFrom = ToBlockAlign(retainFrom.Value, SourceProvider.WaveFormat)
			End If
		End If
	End Sub
#End Region
#Region "Public Methods (ISampleProvider)"
	Public Function Read(buffer As Single(), offset As Integer, count As Integer) As Integer Implements ISampleProvider.Read
		'Anti-clockwise from the most common scenario.
		If IsFlushing Then
			' While flushing, the source is not read; retained values come out at most count per
			' call until 0 signals the end.
			If _retained.Count = 0 Then
				Return 0
			End If
			Dim take = Math.Min(_retained.Count, count)
			' BlockCopy works in bytes, hence the factor of 4 per Single.
			System.Buffer.BlockCopy(_retained.ToArray(), 0, buffer, offset * 4, take * 4)
			_retained = _retained.Skip(take).ToList()
			Return take
		ElseIf Not Retain AndAlso _retained.Count = 0 Then
			' Straight pass-through when nothing is retained or pending.
			Return SourceProvider.Read(buffer, offset, count)
		Else 'Retain And/Or Mix.
			Dim bytesRead As Int32
			Dim numSamples As Int32 = count
			' The pooled array may be longer than requested, so only numSamples values are asked
			' of the source.
			Dim samples As Single() = ArrayPool(Of Single).Shared.Rent(numSamples)
			Dim samplesCounter As Int32
			Dim frameList As New List(Of Single)
			Dim shortenRead As Boolean = False
			Dim blnRetain As Boolean
			While True
				If Retain Then
					blnRetain = (CurrentTime >= RetainFrom)
				End If
				If Not blnRetain AndAlso Retain Then
					' If this read would cross RetainFrom, it is shortened to end there, so the
					' next call begins retaining at that point.
					Dim estEndTime As TimeSpan = CurrentTime + TimeFrom(SourceProvider.WaveFormat, numSamples * 4)
					If estEndTime > RetainFrom Then
						If RetainFrom > TimeSpan.Zero Then
							numSamples = numSamples - (ToBytes(SourceProvider.WaveFormat, (estEndTime - RetainFrom).Value) / 4)
						End If
						shortenRead = True
					End If
				Else
					numSamples = count
				End If
				bytesRead = SourceProvider.Read(samples, 0, numSamples)
				If bytesRead = 0 Then
					Exit While
				End If
				If Not Retain AndAlso _retained.Count = 0 Then
					frameList.AddRange(samples.Take(bytesRead))
					samplesCounter += bytesRead
					If samplesCounter = numSamples Then
						Exit While
					End If
					numSamples = numSamples - bytesRead
				Else
					If _retained.Count <> 0 Then
						Dim audio = samples.Take(bytesRead).ToArray
						Dim mixInSize = Math.Min(bytesRead, _retained.Count)
						Dim retained = _retained.ToArray
						' The overlapping heads are mixed. MixSamples trims both arrays ByRef, so
						' the unmixed rest of the audio follows and the unmixed retained values
						' stay for later calls.
						Dim mixedArr = MixSamples(retained, MixVolume, audio, MixVolume, mixInSize)
						frameList.AddRange(mixedArr)
						frameList.AddRange(audio)
						_retained = retained.ToList
					Else
						frameList.AddRange(samples.Take(bytesRead))
					End If
					' Advances the clock only by the values added in this pass.
					_CurrentTime += TimeFrom(SourceProvider.WaveFormat, (frameList.Count - samplesCounter) * 4)
					samplesCounter = frameList.Count
					' A non-retaining pass stops after one read; a retaining pass keeps reading
					' until the source returns 0.
					If Not blnRetain OrElse shortenRead Then
						Exit While
					Else
						' For example, 88200 values of 32-bit float stereo at 44.1 kHz are 352800
						' bytes, which is one second.
						_RetainedTime = TimeSpan.FromSeconds(((frameList.Count * 4) / SourceProvider.WaveFormat.AverageBytesPerSecond))
					End If
				End If
			End While
			If blnRetain Then
				' Because frameList is cleared, Read returns 0, telling the caller the source has
				' ended while its tail waits in _retained ahead of anything already held.
				_retained = frameList.Concat(_retained).ToList
				frameList.Clear()
			Else
				If frameList.Count > 0 Then
					System.Buffer.BlockCopy(frameList.ToArray(), 0, buffer, offset * 4, frameList.Count * 4)
				End If
			End If
			ArrayPool(Of Single).Shared.Return(samples)
			Return frameList.Count
		End If
	End Function
	''' <summary>
	''' Sums each pair weighted by its volume and clamps to -1..1. For example, volumes of 0.8 on
	''' 0.9 and 0.6 give 1.2, which is clamped to 1.
	''' </summary>
	Private Function MixSamples(ByRef arr1 As Single(), vol1 As Double, ByRef arr2 As Single(), vol2 As Double, count As Integer) As Single()
		If count = 0 Then
			Return Array.Empty(Of Single)()
		End If
		Dim total As Int32 = count
		Dim mixedArr As Single() = DirectCast(Array.CreateInstance(GetType(Single), total), Single())
		For idx As Int32 = 0 To total - 1
			mixedArr(idx) = CSng(ToRange(vol1 * arr1(idx) + vol2 * arr2(idx), -1, 1))
		Next
		arr1 = arr1.Skip(total).ToArray
		arr2 = arr2.Skip(total).ToArray
		Return mixedArr
	End Function
#End Region

End Class
