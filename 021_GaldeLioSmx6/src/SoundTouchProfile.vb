''' <summary>
''' How a player's audio is time-stretched: the play rate, and whether the pitch is kept (the
''' tempo changes) or follows the rate (the audio is resampled).
''' </summary>
Friend Class SoundTouchProfile

  Public Sub New(preservePitch As Boolean, useAntiAliasFilter As Boolean, rate As Single)
    Me.PreservePitch = preservePitch
    Me.UseAntiAliasFilter = useAntiAliasFilter
    Me.Rate = If(rate > 0, rate, 1.0F)
  End Sub

  Public ReadOnly Property PreservePitch As Boolean
  ''' <summary>
  ''' Resampled audio is averaged over each step, so high frequencies do not fold back.
  ''' </summary>
  Public ReadOnly Property UseAntiAliasFilter As Boolean
  Public ReadOnly Property Rate As Single

  Public ReadOnly Property IsStretching As Boolean
    Get
      Return Not Rate.Equals(1.0F)
    End Get
  End Property

End Class
