Imports System
Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Threading

''' <summary>
''' Window Class to show the Evaluation Notice.
''' </summary>
Partial Class EvaluationDialog
	Implements INotifyPropertyChanged

	#Region "Constructor and INotifyPropertyChanged"

	Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

	#End Region

	#Region "Private Variables"
	Private _Monitor As EvaluationMonitor
	Private _ProductName As String
	Private _EvaluationNotes As String
	''' <summary>
	''' Defaults are 30 trial days and a grace period up to day 60, with Continue delayed 500 ms
	''' for each day past the trial.
	''' </summary>
	Private _TrialDays As Integer = 30
	Private _ExtendedTrialDays As Integer = 60
	Private _DialogResult As EvaluationDialogResult = EvaluationDialogResult.Exit
	Private _ExtendedTrialDelay As TimeSpan = New TimeSpan(0,0,0,0,500)
	''' <summary>
	''' Held in a field so the one-shot timer is not collected before it fires.
	''' </summary>
	Private _EvaluationTimer As Timer

	#End Region

	#Region "Constructor"
	
	''' <summary>
	''' Initializes a new instance of the <see cref="EvaluationDialog"/> class.
	''' </summary>
	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()
	End Sub
	
	''' <summary>
	''' Create a new Dialog object with the given <see cref="EvaluationMonitor"/>.
	''' </summary>
	''' <param name="evaluationMonitor"></param>
	Public Sub New(evaluationMonitor As EvaluationMonitor)
		' This call is required by the designer.
		InitializeComponent()
		_Monitor = evaluationMonitor
	End Sub

	''' <summary>
	''' Create a new Dialog object with the given <see cref="EvaluationMonitor"/>.
	''' </summary>
	''' <param name="evaluationMonitor"></param>
	''' <param name="productName"></param>
	Public Sub New(evaluationMonitor As EvaluationMonitor, productName As String)
		
		' This call is required by the designer.
		InitializeComponent()
		Me.ProductName = productName
		_Monitor = evaluationMonitor
	End Sub

	#End Region

	#Region "Properties"
	''' <summary>
	''' The <see cref="EvaluationMonitor">Evaluation Monitor</see> for the product 
	''' Must be set before calling ShowDialog.
	''' <seealso cref="ShowDialog()"/>
	''' </summary>
	Public Property EvaluationMonitor() As EvaluationMonitor
		Get
			Return _Monitor
		End Get
		Set(value As EvaluationMonitor)
			_Monitor = value
		End Set
	End Property

	''' <summary>
	''' The displayed product name for the product being evaluated. 
	''' If not set, defaults to the Entry Assembly <seealso cref="AssemblyProductAttribute"/>.
	''' </summary>
	Public Property ProductName() As String
		Get
			' Falls back to the entry assembly's product attribute. GetEntryAssembly returns
			' Nothing when called from unmanaged code, and then the name stays unset.
			If _ProductName Is Nothing Then
				' Get from the Entry Assembly
				Dim entryAsm As Assembly = Assembly.GetEntryAssembly()
				If entryAsm IsNot Nothing Then
					Dim product As AssemblyProductAttribute = TryCast(Attribute.GetCustomAttribute(entryAsm, GetType(AssemblyProductAttribute)), AssemblyProductAttribute)
					_ProductName = product.Product
				End If
			End If
			' Apply any Formatting.
			Dim nm As String = _ProductName
			' This runs on every read and stores the result. It stays stable because a
			' rewritten name contains "v6": "Myriad Schedule v5" becomes "Myriad Schedule
			' v5/v6" once, and later reads skip it.
			If nm > "" And nm.IndexOf("v6", StringComparison.InvariantCultureIgnoreCase) < 0 Then
				If nm.IndexOf("Myriad Playout", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse nm.IndexOf("Myriad Schedule", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
					nm = Replace(nm, "v5", "v5/v6")
				End If
			End If
			_ProductName = nm
			Return _ProductName
		End Get
		Set(value As String)
			_ProductName = value
			NotifyPropertyChanged("ProductName")
		End Set
	End Property


	''' <summary>
	''' Notes about the Evaluation version, usually including details about 
	''' where to get a licensed version.
	''' </summary>
	''' <remarks>
	''' Additional notes, including a link to more information about the product, 
	''' or to a product dealer for licensing. Notes are shown in a multi-line 
	''' TextBlock with word wrapping enabled.
	''' </remarks>
	Public Property EvaluationNotes() As String
		Get
			Return _EvaluationNotes
		End Get
		Set(value As String)
			' Only a change raises PropertyChanged, and null or whitespace notes collapse the
			' label.
			If _EvaluationNotes Is Nothing OrElse Not _EvaluationNotes.Equals(value) Then
				_EvaluationNotes = value
				NotifyPropertyChanged("EvaluationNotes")
				EvaluationNotesLabel.Visibility = If(String.IsNullOrWhiteSpace(_EvaluationNotes), Visibility.Collapsed, Visibility.Visible)
			End If
		End Set
	End Property


	''' <summary>
	''' The Number of Trial days during which a product can be evaluated before purchase.
	''' </summary>
	''' <remarks>
	''' If not set, defaults to 30 days.
	''' </remarks>
	Public Property TrialDays() As Integer
		Get
			Return _TrialDays
		End Get
		Set(value As Integer)
			_TrialDays = value
		End Set
	End Property


	''' <summary>
	''' The maximum number of days to extended the trial before upgrading to a licensed version.
	''' </summary>
	''' <remarks>
	''' The user will be able to extended their trial up to the Extended Trial Days, 
	''' but we will encourage them to purchase a license.
	''' </remarks>
	Public Property ExtendedTrialDays() As Integer
		Get
			Return _ExtendedTrialDays
		End Get
		Set(value As Integer)
			_ExtendedTrialDays = value
		End Set
	End Property


	''' <summary>
	''' The length of the delay between <see cref="TrialDays"/> and <see cref="ExtendedTrialDays"/>.
	''' </summary>
	''' <remarks>
	''' If not set, defaults to 500 milliseconds to allow time for reading the message.
	''' </remarks>
	Public Property ExtendedTrialDelay() As TimeSpan
		Get
			Return _ExtendedTrialDelay
		End Get
		Set(value As TimeSpan)
			_ExtendedTrialDelay = value
		End Set
	End Property

	''' <summary>
	''' The EvaluationNotice message text.
	''' </summary>
	''' <remarks>
	''' Echoes the Text property of the Main Message TextBlock. 
	''' </remarks>
	Public Property EvaluationMessage() As String
		Get
			Return messageLabel.Text
		End Get
		Set(value As String)
			messageLabel.Text = value
		End Set
	End Property


	''' <summary>
	''' Gets or sets whether the dialog will automatically size itself
	''' to fit its content.  Defaults to True.
	''' </summary>
	''' <remarks>
	''' The dialog uses the layout properties of its contents to hint at 
	''' what size window it should display in.  Generally speaking, if a
	''' given value (like MaxWidth or any size specific Margin or Padding 
	''' value) hints at a certain size, then the dialog should honor that.  
	''' </remarks>
	Public Property AutoSize() As Boolean
		Get
			' Only Height counts as auto-size here. The XAML starts with WidthAndHeight, so
			' this reads False until the setter runs, and setting it True stops the width
			' being sized to content.
			Return SizeToContent = SizeToContent.Height
		End Get
		Set(value As Boolean)
			If value Then
				SizeToContent = Windows.SizeToContent.Height
			Else
				SizeToContent = Windows.SizeToContent.Manual
			End If
		End Set
	End Property

	#End Region 

	#Region "Result"
	''' <summary>
	''' The Result returned by the Dialog.
	''' <seealso href="ShowDialog()"/>
	''' </summary>
	Public Shadows Property DialogResult() As EvaluationDialogResult
		Get
			Return _DialogResult
		End Get
		Set(value As EvaluationDialogResult)
			_DialogResult = value
		End Set
	End Property

	#End Region 

	#Region "ShowDialog Functions"
	''' <summary>
	''' Show this <see langword="EvaluationDialog"/> as a Modal dialog.
	''' Returns the <see cref="DialogResult"/> set by the user.
	''' </summary>
	Public Overloads Function ShowDialog() As EvaluationDialogResult
		' The base result is ignored and only the shadowed result is returned.
		MyBase.ShowDialog()
		Return _DialogResult
	End Function


	''' <summary>
	''' Show this <see cref="EvaluationDialog"/> as a Modal dialog.
	''' Allows monitoring and reporting the usage counts for evaluation.
	''' This is a formatting extension and equivalent to setting
	''' <see cref="EvaluationMonitor"/> and related properties then calling <see cref="ShowDialog()"/>.
	''' </summary>
	''' <param name="evaluationMonitor"></param>
	Public Overloads Function ShowDialog(evaluationMonitor As EvaluationMonitor) As EvaluationDialogResult
		If evaluationMonitor Is Nothing Then
			Throw New ArgumentNullException("evaluationMonitor")
		End If
		_Monitor = evaluationMonitor
		Return Me.ShowDialog()
	End Function


	''' <summary>
	''' Show this <see cref="EvaluationDialog"/> as a Modal dialog.
	''' Allows monitoring and reporting the usage counts for evaluation.
	''' This is a formatting extension and equivalent to setting
	''' <see cref="EvaluationMonitor"/> and related properties then calling <see cref="ShowDialog()"/>.
	''' </summary>
	''' <param name="evaluationMonitor"></param>
	''' <param name="productName"></param>
	Public Overloads Function ShowDialog(evaluationMonitor As EvaluationMonitor, productName As String) As EvaluationDialogResult
		If evaluationMonitor Is Nothing Then
			Throw New ArgumentNullException("evaluationMonitor")
		End If
		_Monitor = evaluationMonitor
		Me.ProductName = productName
		Return Me.ShowDialog()
	End Function
	
	#End Region 

	#Region "Event Handlers"
	Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
		' Without a monitor nothing is formatted or checked, and Continue stays enabled.
		If _Monitor IsNot Nothing Then
			Me.Title = String.Format(Global.GaldeLio.Licensing6.UI.Resources.EvaluationDialog.Window_Title, Me.ProductName)
			messageLabel.Text = String.Format(messageLabel.Text, Me.ProductName)

			' The days counted come from DaysInUse, or from UsageCount when
			' CountUsageOncePerDay is set.
			Dim trialCount As Integer = _Monitor.DaysInUse
			If _Monitor.CountUsageOncePerDay Then
				trialCount = _Monitor.UsageCount
			End If

			' Clamped so the grace period is never negative. A trial of 30 with an extended
			' value of 20 becomes 30, which blocks Continue from day 31.
			If _ExtendedTrialDays < _TrialDays Then
				_ExtendedTrialDays = _TrialDays
			End If

			' The label format takes the count first, then the trial length.
			evaluationDaysLabel.Text = [String].Format(evaluationDaysLabel.Text, trialCount, _TrialDays)
			If trialCount > _TrialDays OrElse _Monitor.Invalid Then
				evaluationDaysLabel.Style = TryCast(Me.Resources("EvaluationInvalidStyle"), Style)
			End If

			' An invalid evaluation blocks Continue outright, whatever the count, and starts
			' no timer.
			If _Monitor.Invalid Then
				evaluationDaysLabel.Text = LicenseResources.EvaluationInvalidMsg
				continueButton.IsEnabled = False
			Else
				' With 30 and 60, Continue is enabled up to day 30 and waits for the timer on
				' days 31 to 60. From day 61 the expired message shows and Continue stays
				' disabled.
				If trialCount > _ExtendedTrialDays Then
					evaluationDaysLabel.Text = LicenseResources.EvaluationExpiredMsg
				End If

				continueButton.IsEnabled = (trialCount <= _TrialDays)
				If trialCount > _TrialDays AndAlso trialCount <= _ExtendedTrialDays Then
					' Ramp up to allow continue after ExtendedTrialDays Days
					continueButton.Content = Global.GaldeLio.Licensing6.UI.Resources.EvaluationDialog.continueButtonWait_Content
					' The delay grows with each day past the trial. At day 40 of 30 it is 10 ×
					' 500 = 5000 ms, reaching 15000 ms at day 60.
					Dim due As Integer = CInt(_ExtendedTrialDelay.TotalMilliseconds * (trialCount - _TrialDays))
					' Timeout.Infinite as the period makes the timer fire once, on a
					' thread-pool thread.
					_EvaluationTimer = New Timer(AddressOf OnEvaluationTimer, Nothing, due, Timeout.Infinite)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Event Handler for the InstallLicense Button.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub installLicenseButton_Click(sender As Object, e As RoutedEventArgs)
		DialogResult = EvaluationDialogResult.InstallLicense
		Close()
	End Sub


	''' <summary>
	''' Event Handler for the Continue Button. 
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub continueButton_Click(sender As Object, e As RoutedEventArgs)
		DialogResult = EvaluationDialogResult.Continue
		Close()
	End Sub

	''' <summary>
	''' Event Handler for the Exit Button.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub exitButton_Click(sender As Object, e As RoutedEventArgs)
		DialogResult = EvaluationDialogResult.Exit
		Close()
	End Sub
	
	
	''' <summary>
	''' Enable the Continue Button. 
	''' </summary>
	Private Sub EnableContinue()
		' Restores the normal caption in place of the waiting text.
		continueButton.IsEnabled = True
		continueButton.Content = Global.GaldeLio.Licensing6.UI.Resources.EvaluationDialog.continueButton_Content
	End Sub

	''' <summary>
	''' This routine is called by the Evaluation Timer. We have to use Dispatcher.BeginInvoke to get the action onto the WPF UI thread.
	''' </summary>
	Protected Overridable Sub OnEvaluationTimer(state As Object)
		' The callback runs off the UI thread, so the button may only be changed through the
		' Dispatcher.
		Me.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, New EnableContinueDelegate(AddressOf Me.EnableContinue))
	End Sub
	#End Region
	
	#Region "Private Delegate for BeginInvoke"
	''' <summary>
	''' Delegate for calling Me.EnableContinue.
	''' </summary>
	Private Delegate Sub EnableContinueDelegate()
	
	#End Region

End Class
