' Reads and restores the master volume of active Core Audio endpoints through CoreAudioApi.
' GetActiveCurrentMixerLinesWin7 fills the shared MixerLines array with each active endpoint's
' name and its position among all endpoints. The other methods then look up a fresh enumeration by
' that position, so they rely on the device order staying the same between calls.
' SavePresentMixerVolume writes one level per line to Win7MixerVolume.txt in the application root,
' while SetWin7MixerForExperiment reads that file from TempDirectory, checks a stored sound-card
' name, then writes the levels back and unmutes each endpoint.
Imports CoreAudioApi
Imports System.IO

Public Class Win7Mixer
	Public Structure ActiveMixeLineStructuteWin7
		Dim LineIndex As Integer
		Dim LineName As String
		Dim LineMasterVolume As Double
	End Structure

	Public Structure MixerStructure
		Dim index As Integer
		Dim Name As String
		Dim ID As String

		Dim MasterVolume As Single
		Dim MasterVolumeScalar As Double

		Dim MaxVolumeInMixer As Single
		Dim MinVolumeInMixer As Single
		Dim NumberOfChannels As Single
		Dim Mute As Boolean
		Dim MixerState As Byte
	End Structure

	''' <summary>
	''' Both arrays hold 101 entries until GetActiveCurrentMixerLinesWin7 sizes MixerLines to the
	''' number of active endpoints, anew at each call.
	''' </summary>
	Public MyMixer(100) As MixerStructure
	Public MixerLines(100) As ActiveMixeLineStructuteWin7
	Public ApplicationRootDir As String = Directory.GetCurrentDirectory()
	Public ShowMessages As Boolean = True

	Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

	End Sub

	Public Function GetActiveCurrentMixerLinesWin7()
		Dim DevEnum As New MMDeviceEnumerator
		Dim devices As MMDeviceCollection = DevEnum.EnumerateAudioEndPoints(EDataFlow.eAll, EDeviceState.DEVICE_STATEMASK_ALL)
		Dim s As String = ""
		Dim Count As Integer = 0
		Dim i As Integer

		' LineIndex keeps the position among endpoints in every state, not just active ones. For
		' example, if only endpoints 2 and 5 are active, MixerLines holds LineIndex values 2 and
		' 5.
		ReDim MixerLines(devices.Count - 1)
		For i = 0 To devices.Count - 1

			If devices(i).State = EDeviceState.DEVICE_STATE_ACTIVE Then

				MixerLines(Count).LineIndex = i
				MixerLines(Count).LineName = devices(i).FriendlyName
				s = s & MixerLines(Count).LineName & "    " & CStr(MixerLines(Count).LineIndex) & vbCrLf
				Count = Count + 1
			End If
		Next i
		' With no active endpoint, Count stays 0 and this leaves an empty array, so the callers'
		' loops do nothing.
		ReDim Preserve MixerLines(Count - 1)
		Return MixerLines

	End Function

	''' <summary>
	''' Reads each active endpoint's master volume into MixerLines; lists them in a message only when
	''' ShowMessages is set.
	''' </summary>
	Public Sub GetPresentMixerStatus()
		Dim DevEnum As New MMDeviceEnumerator
		Dim devices As MMDeviceCollection = DevEnum.EnumerateAudioEndPoints(EDataFlow.eAll, EDeviceState.DEVICE_STATEMASK_ALL)
		Dim s As String = ""
		Dim i As Integer

		GetActiveCurrentMixerLinesWin7()
		For i = 0 To MixerLines.Length - 1
			' MasterVolumeLevel is the endpoint's level in decibels. The enumeration above uses
			' the same flags, so LineIndex points at the same device.
			MixerLines(i).LineMasterVolume = devices(MixerLines(i).LineIndex).AudioEndpointVolume.MasterVolumeLevel
			s = s & MixerLines(i).LineName & "    " & CStr(MixerLines(i).LineMasterVolume) & vbCrLf
		Next i
		If ShowMessages Then MsgBox(s)
	End Sub

	Public Sub SavePresentMixerVolume()
		Dim i As Integer

		' Turns the message box off only for this call so that a save runs silently, then turns it
		' back on.
		ShowMessages = False
		GetPresentMixerStatus()
		ShowMessages = True
		Dim Dummy(MixerLines.Length - 1) As String
		For i = 0 To MixerLines.Length - 1
			Dummy(i) = Convert.ToString(MixerLines(i).LineMasterVolume)

		Next

		Dim MixerFilename As String = PRISAREN_MAIN.ApplicationRootDirectory & "\Win7MixerVolume.txt"
		Dim MixerFileAttributes As FileAttributes = FileAttributes.Normal

		' If the first write fails, the attributes are reset to Normal, clearing a read-only flag,
		' and the write is retried once. A second failure propagates to the caller.
		If File.Exists(MixerFilename) = True Then
			Try
				File.WriteAllLines(MixerFilename, Dummy)
			Catch
				MixerFileAttributes = FileAttributes.Normal
				File.SetAttributes(MixerFilename, MixerFileAttributes)
				File.WriteAllLines(MixerFilename, Dummy)
				File.SetAttributes(MixerFilename, MixerFileAttributes)
			End Try
		Else
			File.WriteAllLines(MixerFilename, Dummy)
			File.SetAttributes(MixerFilename, MixerFileAttributes)
		End If

	End Sub

	Public Function SetWin7MixerForExperiment() As Boolean
		Dim SoundCardNameTemp As String
		Dim SoundCardFilename As String = PRISAREN_MAIN.TempDirectory & "\SoundCardFilename.txt"
		Dim Dummy() As String
		Dim i, k As Integer
		' Both the saved sound-card name and the volume file must exist in TempDirectory;
		' otherwise the user is told to calibrate and False is returned.
		If File.Exists(SoundCardFilename) = True And File.Exists(PRISAREN_MAIN.TempDirectory & "\Win7MixerVolume.txt") = True Then
			SoundCardNameTemp = File.ReadAllText(SoundCardFilename)
			' The whole file text must equal the current name exactly, including any line break or
			' trailing spaces.
			If SoundCardNameTemp = PRISAREN_MAIN.SoundCardName Then

				ReDim Dummy(50)
				If File.Exists(PRISAREN_MAIN.TempDirectory & "\Win7MixerVolume.txt") = True Then Dummy = File.ReadAllLines(PRISAREN_MAIN.TempDirectory & "\Win7MixerVolume.txt")
				i = 0
				k = 0

				' ReadAllLines yields no Nothing entries, so k equals the line count. An empty
				' file gives k = 0 and an empty array, so nothing is restored, yet the method
				' still returns True.
				For i = 0 To Dummy.Length - 1 Step 1
					If Not Dummy(i) Is Nothing Then
						k = k + 1
					End If
				Next i
				ReDim Preserve Dummy(k - 1)
				' Refreshes MixerLines so that saved line i goes to the i-th active endpoint. This
				' works only while the device order is unchanged since saving; saved lines beyond
				' the active endpoints are skipped.
				GetActiveCurrentMixerLinesWin7()

				Dim DevEnum As New MMDeviceEnumerator
				Dim Devices As MMDeviceCollection = DevEnum.EnumerateAudioEndPoints(EDataFlow.eAll, EDeviceState.DEVICE_STATEMASK_ALL)
				Dim Device As MMDevice
				For i = 0 To Math.Min(Dummy.Length, MixerLines.Length) - 1 Step 1
					Device = Devices(MixerLines(i).LineIndex)

					' Each saved line is parsed as a decibel level. A line that is not a number
					' throws here, after the earlier endpoints have already been changed.
					Device.AudioEndpointVolume.MasterVolumeLevel = CSng(Convert.ToDouble(Dummy(i)))
					Device.AudioEndpointVolume.Mute = False
				Next i
				Return True
			Else
				' On a name mismatch, the Settings menu item on the main form is re-enabled so the
				' user can recalibrate.
				MsgBox("The existing settings were based on " & SoundCardNameTemp & vbCrLf & "However, the detected (active) sound card is " & PRISAREN_MAIN.SoundCardName & vbCrLf & "You have to run Settings again to be able to continue using the PRISAREN software.")
				PRISAREN_MAIN.SettingsToolStripMenuItem.Enabled = True
				Return False
			End If

		Else
			MsgBox("System must be calibrated first.  Please click on Settings to calibrate")
			Return False
		End If

	End Function

	Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
		GetPresentMixerStatus()

	End Sub

	Public Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

		SavePresentMixerVolume()
	End Sub

	Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
		SetWin7MixerForExperiment()
	End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		Dim DevEnum As New MMDeviceEnumerator
		Dim devices As MMDeviceCollection = DevEnum.EnumerateAudioEndPoints(EDataFlow.eAll, EDeviceState.DEVICE_STATEMASK_ALL)
		Dim s As String = ""
		Dim i As Integer
		For i = 0 To devices.Count - 1

			' Lists every endpoint in any state with its state value and enumeration index, which
			' is the same index stored in LineIndex.
			s = s & CStr(devices(i).State) & "   " & devices(i).FriendlyName & "    " & CStr(i) & vbCrLf

		Next i

		MsgBox(s)
	End Sub
End Class
