Imports System.Reflection
Imports vjUSB.CHDKPTPRemote

''' <summary>
''' What the tests share: fresh stand-in folders, the program's own folder as the current one, the
''' program's main window with a connected stand-in session, its private members, and answers to
''' the dialogs it opens.
''' </summary>
Public Module Helpers
    Public ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    Public Card, Ports, Pics As String
    Private Answers As Timer

    ''' <summary>
    ''' Starts a test from the shipped ini and cache, an empty card (the camera attached), an empty
    ''' picture folder named as the program names folders (ending in a backslash) and, unless told
    ''' otherwise, a controller on COM3.
    ''' </summary>
    Public Sub Fresh(Optional ByVal Controller As Boolean = True)
        If Answers IsNot Nothing Then Answers.Dispose()
        ' As the program's start does.
        Application.EnableVisualStyles()
        VJControl.My.MyProject.Forms.frmVJ = Nothing
        Dim Root As String = Path.Combine(Path.GetTempPath(), "vjtest")
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
        Card = Root & "/card" : Ports = Root & "/ports" : Pics = Root & "/pics\"
        For Each D As String In {Card, Ports, Root & "/pics"}
            Directory.CreateDirectory(D)
        Next
        If Controller Then File.WriteAllText(Ports & "/COM3", "")
        Environment.SetEnvironmentVariable("VJ_CAMERA_CARD", Card)
        Environment.SetEnvironmentVariable("VJ_SERIAL_PORTS", Ports)
        Directory.SetCurrentDirectory(Bin)
        For Each F As String In {"VJControl.ini", "thumbs.mdb"}
            If Not File.Exists(F & ".orig") Then File.Copy(F, F & ".orig")
            File.Copy(F & ".orig", F, True)
        Next
    End Sub

    ''' <summary>
    ''' The program's main window, loaded, its connect timer stopped.
    ''' </summary>
    Public Function MainWindow() As VJControl.frmVJ
        Dim F As VJControl.frmVJ = VJControl.My.MyProject.Forms.frmVJ
        F.Show()
        F.tmrConnect.Enabled = False
        Return F
    End Function

    ''' <summary>
    ''' The main window behind the licence check: a connected stand-in session put in as InitSession
    ''' would after a pass, its lists filled, the LastUsed profile selected, pictures going to Pics.
    ''' </summary>
    Public Function Behind(Optional ByVal Mode As String = "Auto") As VJControl.frmVJ
        Dim F As VJControl.frmVJ = MainWindow()
        Dim S As New cSessionMN(cSession.ListDevices(True)(0))
        S.Connect()
        Priv(F, "Session") = S
        F.cmbTv.Items.AddRange(S.getTVSteps.ToArray())
        F.cmbAV.Items.AddRange(S.getAVSteps.ToArray())
        F.cmbISO.Items.AddRange(S.getISOSteps.ToArray())
        F.cmbMode.Items.AddRange({"Auto", "Manual", "Program", "Video", "3DHighRes", "EDIA", "360 Degree View", "DeepLook - 1 : Ring"})
        F.cmbProfile.Text = "LastUsed"
        F.txtDestination.Text = Pics
        F.picPreview.Visible = True
        F.panelCapture.Enabled = True
        F.cmbMode.SelectedItem = Mode
        Run(F, "cmbMode_DropDownClosed", Nothing, Nothing)
        Return F
    End Function

    Public Function Session(ByVal F As VJControl.frmVJ) As cSessionMN
        Return Priv(F, "Session")
    End Function

    ''' <summary>
    ''' A private field of the object.
    ''' </summary>
    Public Property Priv(ByVal O As Object, ByVal Name As String) As Object
        Get
            Return O.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(O)
        End Get
        Set(ByVal Value As Object)
            O.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(O, Value)
        End Set
    End Property

    ''' <summary>
    ''' Calls a private method of the object.
    ''' </summary>
    Public Function Run(ByVal O As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Try
            Return O.GetType().GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(O, Args)
        Catch Ex As TargetInvocationException
            Throw Ex.InnerException
        End Try
    End Function

    ''' <summary>
    ''' Answers every dialog the program opens from now on (MsgBox, InputBox, MessageBox, folder
    ''' browser) with Reply, typing Text first where the dialog has a text box.
    ''' </summary>
    Public Sub Answer(ByVal Reply As DialogResult, Optional ByVal Text As String = Nothing)
        If Answers IsNot Nothing Then Answers.Dispose()
        Answers = New Timer With {.Interval = 100}
        AddHandler Answers.Tick, Sub()
                                     For Each D As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If D.Modal Then
                                             If Text IsNot Nothing Then
                                                 For Each T As TextBox In D.Controls.OfType(Of TextBox)()
                                                     T.Text = Text
                                                 Next
                                             End If
                                             D.DialogResult = Reply
                                         End If
                                     Next
                                 End Sub
        Answers.Start()
    End Sub

    ''' <summary>
    ''' Lets the program's timers and workers run until Done holds, for at most Seconds.
    ''' </summary>
    Public Function WaitFor(ByVal Done As Func(Of Boolean), Optional ByVal Seconds As Double = 10) As Boolean
        Dim Until As Date = Now.AddSeconds(Seconds)
        While Not Done() And Now < Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return Done()
    End Function

    ''' <summary>
    ''' The commands the stand-in controller on COM3 has received, one a line.
    ''' </summary>
    Public Function Sent() As String
        Return File.ReadAllText(Ports & "/COM3")
    End Function

    ''' <summary>
    ''' Waits until the file exists and has stopped growing, as after a program started without
    ''' waiting has finished it.
    ''' </summary>
    Public Function Written(ByVal FileName As String, Optional ByVal Seconds As Double = 20) As Boolean
        Dim Last As Long = -1
        Return WaitFor(Function()
                           If Not File.Exists(FileName) Then Return False
                           Dim Now As Long = New FileInfo(FileName).Length
                           If Now = Last Then Return True
                           Last = Now
                           Threading.Thread.Sleep(300)
                           Return False
                       End Function, Seconds)
    End Function

    Public Function PicSize(ByVal FileName As String) As Size
        Using S As New FileStream(FileName, FileMode.Open, FileAccess.Read)
            Return Image.FromStream(S).Size
        End Using
    End Function
End Module
