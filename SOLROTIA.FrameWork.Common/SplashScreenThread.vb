Imports System.Threading
''' <summary>
''' Any splash form still held is closed before the new one is built, so calling Show again replaces
''' the splash screen instead of stacking a second one.
''' </summary>
Class SplashScreenThread
	Dim WithEvents _frm As SolrotiaSplashScreen
	Dim _thread As System.Threading.Thread
	Public Sub Show(title As String, description As String, ByVal version As String, copyright As String, secondsForShow As Integer, secondsToClose As Integer, ByVal register As Boolean, ByVal cultureInfo As System.Globalization.CultureInfo, lic As License, owner As Object)
		If _frm IsNot Nothing Then
			_frm.Close()
			_frm = Nothing

		End If

		_frm = New SolrotiaSplashScreen(title, description, version, copyright, secondsForShow, secondsToClose, register, cultureInfo, lic, True, owner)

		_frm.TopMost = True
		_thread = New Thread(AddressOf ShowSplashForm)
		' The culture is set before Start so the form's text is formatted and localised with the
		' requested culture.
		_thread.CurrentUICulture = cultureInfo
		_thread.CurrentCulture = cultureInfo
		_thread.Start()
	End Sub

	''' <summary>
	''' Runs the form's message loop on the worker thread and blocks there until the form closes.
	''' </summary>
	Private Sub ShowSplashForm()
		Application.Run(_frm)
		_frm = Nothing
	End Sub

	''' <summary>
	''' Reacts to the form's own CloseForm event by closing it and dropping the reference.
	''' </summary>
	Private Sub _frm_CloseForm() Handles _frm.CloseForm
		_frm.Close()
		_frm = Nothing
	End Sub

End Class
