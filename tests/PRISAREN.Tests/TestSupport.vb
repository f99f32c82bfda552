
' The tests share PRISAREN's default form instances and the process's current folder: run them one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers for driving PRISAREN's own code in tests: its default form instances, a working folder with
''' the suite's files, and the closing of the message boxes that the code shows.
''' </summary>
Public Module TestSupport

    Public ReadOnly Property Main As PRISAREN.PRISAREN_MAIN
        Get
            Return PRISAREN.My.MyProject.Forms.PRISAREN_MAIN
        End Get
    End Property

    Public ReadOnly Property TrialForm As PRISAREN.Trial
        Get
            Return PRISAREN.My.MyProject.Forms.Trial
        End Get
    End Property

    ''' <summary>
    ''' A new working folder holding PRISAREN\ and the suite's shared folder with its calibration files,
    ''' as the launcher stand-in writes them; PUBLIC points at it. Returns the folder.
    ''' </summary>
    Public Function NewWorkFolder() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "prisaren-test-" & Guid.NewGuid().ToString("N"))
        Dim SharedFolder As String = Path.Combine(Folder, "PSYCHOACOUSTICS")
        Directory.CreateDirectory(SharedFolder)
        Directory.CreateDirectory(Path.Combine(Folder, "PRISAREN"))
        File.WriteAllText(Path.Combine(SharedFolder, "calib.txt"), "1")
        File.WriteAllText(Path.Combine(SharedFolder, "voltage.txt"), "1")
        File.WriteAllText(Path.Combine(SharedFolder, "Headphones.txt"), "100")
        File.WriteAllText(Path.Combine(SharedFolder, "SoundCardFilename.txt"), "Stand-in Sound Card")
        File.WriteAllLines(Path.Combine(SharedFolder, "Win7MixerVolume.txt"), {"0"})
        File.WriteAllLines(Path.Combine(SharedFolder, "VOL_SLIDERS.TXT"), {"65535", "65535"})
        File.WriteAllText(Path.Combine(Folder, "PRISAREN", "Exp_type.txt"), "1")
        Environment.SetEnvironmentVariable("PUBLIC", Folder)
        Directory.SetCurrentDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>
    ''' Runs action and closes every message box that it shows (Mono's MessageBoxForm); returns the
    ''' texts of those message boxes, in order.
    ''' </summary>
    Public Function AnswerMessageBoxes(ByVal action As Action) As List(Of String)
        Dim Texts As New List(Of String)
        Dim Closer As New Timer With {.Interval = 50}
        AddHandler Closer.Tick, Sub()
                                    For Each OpenForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If OpenForm.GetType().Name = "MessageBoxForm" Then
                                            Texts.Add(CStr(OpenForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(OpenForm)))
                                            OpenForm.Close()
                                        End If
                                    Next
                                End Sub
        Closer.Start()
        Try
            action()
        Finally
            Closer.Stop()
        End Try
        Return Texts
    End Function

    ''' <summary>
    ''' Raises an event of a control or menu item as Windows Forms does, through its On... method: for
    ''' example Raise(TrialForm.SubjectTextBox, "MouseHover").
    ''' </summary>
    Public Sub Raise(ByVal target As Object, ByVal eventName As String)
        target.GetType().GetMethod("On" & eventName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {GetType(EventArgs)}, Nothing).Invoke(target, {EventArgs.Empty})
    End Sub

    ''' <summary>The command-line arguments that My.Application.CommandLineArgs gives PRISAREN.</summary>
    Public Sub SetCommandLine(ByVal ParamArray args() As String)
        GetType(Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(PRISAREN.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)(args))
    End Sub

    ''' <summary>
    ''' Starts PRISAREN as the launcher does, in a new working folder (NewWorkFolder) with the given
    ''' arguments and experiment type: new main and Trial windows, ERB mode off as in a new process, the
    ''' main window shown (its Load shows Trial). Trial.calrelin, PRISAREN's own flag, stands for the
    ''' suite's running process. Returns the working folder.
    ''' </summary>
    Public Function StartPRISAREN(ByVal ExperimentType As Integer, ByVal ParamArray args() As String) As String
        PRISAREN.My.MyProject.Forms.Trial = Nothing
        PRISAREN.My.MyProject.Forms.PRISAREN_MAIN = Nothing
        Dim Folder As String = NewWorkFolder()
        File.WriteAllText(Path.Combine(Folder, "PRISAREN", "Exp_type.txt"), CStr(ExperimentType))
        SetCommandLine(args)
        PRISAREN.PRISAREN_MAIN.ERBAsBandwidth = False
        PRISAREN.Trial.calrelin = True
        Main.Show()
        Application.DoEvents()
        Return Folder
    End Function

End Module
