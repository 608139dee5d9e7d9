Partial Public Class MiniMediaPlayerView
	Inherits GaldeLio.MyriadDatabaseCore6.UI.MediaPlayerViewBase
	
	'''<summary>
	'''ThisMiniPlayerView Name field
	'''</summary>
	Friend WithEvents ThisMiniPlayerView As GaldeLio.MyriadDatabaseCore6.UI.MiniMediaPlayerView
	
	'''<summary>
	'''NoContentGrid Name field
	'''</summary>
	Friend WithEvents NoContentGrid As System.Windows.Controls.Grid
	
	'''<summary>
	'''ContentGrid Name field
	'''</summary>
	Friend WithEvents ContentGrid As System.Windows.Controls.Grid
	
	'''<summary>
	'''WaveformDisplayControl Name field
	'''</summary>
	Friend WithEvents WaveformDisplayControl As WaveformDisplay
	
	'''<summary>
	'''currentSectionProgress Name field
	'''</summary>
	Friend WithEvents currentSectionProgress As System.Windows.Controls.ProgressBar
	
	'''<summary>
	'''ClickCatcherBorder Name field
	'''</summary>
	Friend WithEvents ClickCatcherBorder As System.Windows.Controls.Border
	
	'''<summary>
	'''MutedButton Name field
	'''</summary>
	Friend WithEvents MutedButton As System.Windows.Controls.Button
	
	'''<summary>
	'''VolumeSlider Name field
	'''</summary>
	Friend WithEvents VolumeSlider As System.Windows.Controls.Slider
	
	'''<summary>
	'''LargeVolumeSlider Name field
	'''</summary>
	Friend WithEvents LargeVolumeSlider As GaldeLio.Multimedia6.UI.VolumeFader
End Class
