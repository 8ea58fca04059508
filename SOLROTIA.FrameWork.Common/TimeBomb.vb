Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Measures how long the application has been in use since its install date against a day limit.
''' That state is restored from up to two encrypted keys and written back out through Key.
''' </summary>
Public Class TimeBomb
	Private _data As TimeBombData = Nothing
	''' <summary>
	''' Becomes False whenever a supplied key cannot be decoded or belongs to another app id. From
	''' then on Ok returns False and DaysLeft returns 0.
	''' </summary>
	Private _ok As Boolean = True
	Private ReadOnly _appId As String
	Private _maxDays As Integer

	Friend Sub New(appid As String)
		_appId = appid
	End Sub

	''' <summary>
	''' Init must run before Ok, DaysLeft or Key, because those read _data and _data is only set
	''' here.
	''' </summary>
	Public Sub Init(key1 As String, key2 As String, maxDays As Integer)
		Dim t1 As TimeBombData = Nothing
		Dim t2 As TimeBombData = Nothing
		_maxDays = maxDays

		Try
			If (String.IsNullOrEmpty(key1)) = False Then t1 = New TimeBombData(key1, 1)
		Catch
			_ok = False
		End Try

		Try
			If (String.IsNullOrEmpty(key2)) = False Then t2 = New TimeBombData(key2, 2)
		Catch
			_ok = False
		End Try

		' When both keys decode for this app, the earliest install date and the largest minute
		' count win. For example, stored 100, computed 50 and t2 stored 300 give 300, so resetting
		' one key cannot shorten the elapsed time.
		If (t1 IsNot Nothing) AndAlso (t2 IsNot Nothing) Then
			If (t1.AppId.Equals(_appId)) Then
				_data = t1
				If t2.AppId.Equals(_appId) Then
					If _data.InstallDate <> t2.InstallDate Then
						If _data.InstallDate > t2.InstallDate Then
							_data.InstallDate = t2.InstallDate
						End If
					End If
					Dim i As Double = _data.GetMinutes()
					If i > _data.Minutes Then
						_data.Minutes = i
					End If
					If t2.GetMinutes() > _data.Minutes Then _data.Minutes = t2.GetMinutes()
					If t2.Minutes > _data.Minutes Then _data.Minutes = t2.Minutes

				Else
					_ok = False
				End If
			Else
				_ok = False
			End If
		ElseIf (t1 IsNot Nothing) Then
			If (t1.AppId.Equals(_appId)) Then
				' The other key was supplied but failed to decode, so the result is marked not ok
				' while the valid key is still used.
				If (String.IsNullOrEmpty(key2) = False) Then _ok = False
				_data = t1
			Else
				_ok = False
			End If
		ElseIf (t2 IsNot Nothing) Then
			If (t2.AppId.Equals(_appId)) Then
				If (String.IsNullOrEmpty(key1) = False) Then _ok = False
				_data = t2
			Else
				_ok = False
			End If
		End If

		' With no usable key, counting starts now at 0 minutes. If any key was supplied at all,
		' that is treated as a failure.
		If _data Is Nothing Then
			If (String.IsNullOrEmpty(key1) = False) OrElse (String.IsNullOrEmpty(key2) = False) Then _ok = False
			_data = New TimeBombData(_appId, Now, 0)
		End If
	End Sub

	''' <summary>
	''' Keeps the larger of the stored and elapsed minutes and writes it back, so the count never
	''' goes backwards. With maxDays 30 the limit is 43200 minutes.
	''' </summary>
	Public Function Ok() As Boolean
		If _ok = False OrElse _data Is Nothing Then Return False
		Dim actualMins As Double = _data.GetMinutes()

		If (_data.Minutes > actualMins) Then
			actualMins = _data.Minutes
		Else
			_data.Minutes = actualMins
		End If
		Return (_maxDays * 24 * 60 > actualMins)
	End Function

	''' <summary>
	''' For example, with maxDays 30 and 10000 used minutes, diff is 33200. Dividing by 1440 gives
	''' 23.06, which rounds to 23.
	''' </summary>
	Public Function DaysLeft() As Integer
		If _ok = False OrElse _data Is Nothing Then Return 0
		Dim diff As Double = (_maxDays * 24 * 60) - GetActualMinutes()
		If diff < 0 Then
			Return 0
		End If
		Return CInt(Math.Round(diff / (24 * 60), 0))
	End Function

	Private Function GetActualMinutes() As Double
		Dim actualMins As Double = _data.GetMinutes()

		If (_data.Minutes > actualMins) Then
			actualMins = _data.Minutes
		Else
			_data.Minutes = actualMins
		End If
		Return actualMins
	End Function

	''' <summary>
	''' The slot number is part of the encryption key, so a key must be read back with the same
	''' number it was created with (1 for key1, 2 for key2).
	''' </summary>
	Public Default ReadOnly Property Key(ByVal number As Integer) As String
		Get
			Return _data(number)
		End Get
	End Property

	Private Class TimeBombData

		Public Sub New()
		End Sub

		''' <summary>
		''' The decrypted text must hold exactly three '~'-separated fields: app id,
		''' invariant-culture date and minutes. Decrypt returns an empty string on failure, which
		''' has no '~', so any bad key ends in "Wrong Key".
		''' </summary>
		Public Sub New(key As String, number As Integer)
			Dim decrypt As String = Crypto.Decrypt(key, "TimeBomb" & number.ToString())
			If InStr(decrypt, "~") > 0 Then
				If decrypt.Split("~"c).Count = 3 Then
					Try
						Dim f() As String = decrypt.Split("~"c)
						AppId = f(0)
						InstallDate = CType(Convert.ChangeType(f(1), GetType(DateTime), CultureInfo.InvariantCulture), Date)
						Minutes = CDbl(f(2))
					Catch ex As Exception
						Throw New Exception("Wrong Key")
					End Try
				Else
					Throw New Exception("Wrong Key")
				End If
			Else
				Throw New Exception("Wrong Key")
			End If
		End Sub

		Public Sub New(appId As String, installDate As DateTime, minutes As Double)
			Me.AppId = appId
			Me.InstallDate = installDate
			Me.Minutes = minutes
		End Sub

		Public Property AppId As String
		Public Property InstallDate As DateTime
		Public Property Minutes As Double

		Public Class Crypto
			''' <summary>
			''' These instances are shared, and Encrypt and Decrypt set Key and Mode on every call
			''' before use.
			''' </summary>
			Private Shared ReadOnly Aes As AesCryptoServiceProvider = New AesCryptoServiceProvider()
			Private Shared ReadOnly Md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()

			' implementation independent code for creating a key
			Private Shared Function Md5Hash(value As String) As Byte()
				' An MD5 hash is 16 bytes, which gives a 128-bit AES key.
				Return Md5.ComputeHash(Encoding.ASCII.GetBytes(value))
			End Function

			' encryption 
			Public Shared Function Encrypt(stringToEncrypt As String, key As String) As String
				Aes.Key = Md5Hash(key)
				Aes.Mode = CipherMode.ECB
				Dim buffer As Byte() = Encoding.ASCII.GetBytes(stringToEncrypt)

				' encrypt through an ICryptoTransform
				Return Convert.ToBase64String(Aes.CreateEncryptor().TransformFinalBlock(buffer, 0, buffer.Length))
			End Function

			' decryption 
			Public Shared Function Decrypt(encryptedString As String, key As String) As String
				Try
					Aes.Key = Md5Hash(key)
					Aes.Mode = CipherMode.ECB

					' decrypt through an ICryptoTransform
					Dim buffer As Byte() = Convert.FromBase64String(encryptedString)
					Return Encoding.ASCII.GetString(Aes.CreateDecryptor().TransformFinalBlock(buffer, 0, buffer.Length))
				Catch
					Return String.Empty
				End Try
			End Function

		End Class
		Public Default ReadOnly Property Key(ByVal number As Integer) As String
			Get
				Dim actualMins As Double = GetMinutes()

				If (Minutes > actualMins) Then
					actualMins = Minutes
				Else
					Minutes = actualMins
				End If
				' Writes the same three-field format that the parsing constructor reads, using the
				' larger minute count.
				Return Crypto.Encrypt(CStr(AppId & "~" + Convert.ChangeType(InstallDate, GetType(String), CultureInfo.InvariantCulture) + "~" + actualMins.ToString()), "TimeBomb" & number.ToString())
			End Get
		End Property

		Public Function GetMinutes() As Double
			' Counts whole minutes since the install date, rounded down.
			Return Math.Floor(Now.Subtract(InstallDate).TotalMinutes)
		End Function

	End Class

End Class
