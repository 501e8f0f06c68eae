Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every test gets its own settings folder and output folder, and runs its forms on a thread of
''' its own, so each test sees fresh default form instances.
''' </summary>
Public MustInherit Class TestBase
    Implements IDisposable
    Protected ReadOnly Work_Dir As String = Path.Combine(Path.GetTempPath(), "WebPDF.Tests", Guid.NewGuid.ToString("N"))
    Protected ReadOnly Out_Dir As String = Path.Combine(Work_Dir, "out")
    ''' <summary>Captions of the message boxes that were answered, in order.</summary>
    Protected ReadOnly Answered As New List(Of String)
    ''' <summary>What the auto-answer types into frmInputBox.</summary>
    Protected InputBox_Answer As String = ""
    ''' <summary>Answers by caption; a message box not named here is closed, which is never Yes.</summary>
    Protected ReadOnly Answers As New Dictionary(Of String, DialogResult)
    ''' <summary>Called with every other open form, after the tick, so what it opens can be answered.</summary>
    Protected On_Form As Action(Of Form) = Sub(f)
                                           End Sub

    ''' <summary>The program's default form instances (frmMain, frmPDFConvert, ...) of this thread.</summary>
    Friend Shared ReadOnly Property Forms As Webページや画像をPDFに変換するソフト.My.MyProject.MyForms
        Get
            Return Webページや画像をPDFに変換するソフト.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>
    ''' Mono's X input method crashes in XFilterEvent when several threads pump messages, as the
    ''' conversion worker does; it is read when WinForms starts.
    ''' </summary>
    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_WINFORMS_XIM_STYLE", "disabled")
    End Sub

    Protected Sub New()
        Directory.CreateDirectory(Out_Dir)
        modINI関係.App_Path = Path.Combine(Work_Dir, "app")
        modINI関係.Cashe_Path = Path.Combine(modINI関係.App_Path, "WebView2Data")
        Setting_Syokika()
        Output_pdf_Directory = Out_Dir
        INI_Save_Load(True)
        Webp_dll_x64_flg = Environment.Is64BitProcess
        Capture_Cancel_Flg = 0
        frmPDFConvert_NoMsg_Flg = True
        PDF_Folder_List_Count_Str = ""
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Work_Dir, True)
    End Sub

    ''' <summary>
    ''' Runs the body on an STA thread whose timer answers message boxes (as if closed) and
    ''' frmInputBox (with InputBox_Answer), then rethrows what the body threw.
    ''' </summary>
    Protected Sub Run_UI(ByVal body As Action)
        Dim err As Exception = Nothing
        Dim t As New Thread(Sub()
                                Using answer As New System.Windows.Forms.Timer With {.Interval = 50}
                                    AddHandler answer.Tick, Sub() Answer_Open_Forms()
                                    answer.Start()
                                    Try
                                        body()
                                    Catch ex As Exception
                                        err = ex
                                    End Try
                                End Using
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    ''' <summary>
    ''' A form is answered on its own thread: the overwrite question, for one, comes from the
    ''' conversion worker.
    ''' </summary>
    Private Sub Answer_Open_Forms()
        Dim open As List(Of Form)
        Try
            open = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList
        Catch ex As InvalidOperationException
            Return ' another thread opened or closed a form meanwhile
        End Try
        For Each f As Form In open
            f.BeginInvoke(New Action(Sub() Answer(f)))
        Next
    End Sub

    Private Sub Answer(ByVal f As Form)
        If Not f.Visible Then Return
        If f.GetType.Name.Contains("MessageBox") Then
            SyncLock Answered
                Answered.Add(f.Text)
            End SyncLock
            If Answers.ContainsKey(f.Text) Then f.DialogResult = Answers(f.Text) Else f.Close()
        ElseIf TypeOf f Is frmInputBox Then
            DirectCast(f, frmInputBox).TextBox1.Text = InputBox_Answer
            DirectCast(f, frmInputBox).btnOK.PerformClick()
        Else
            On_Form(f)
        End If
    End Sub

    ''' <summary>Pumps messages until the condition holds or the seconds run out.</summary>
    Protected Shared Function Wait_For(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30) As Boolean
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until condition() OrElse Now > limit
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    Protected Function Make_Image(ByVal name As String, ByVal width As Integer, ByVal height As Integer, Optional ByVal folder As String = Nothing) As String
        Dim file As String = Path.Combine(If(folder, Work_Dir), name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using bmp As New Bitmap(width, height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.FillEllipse(Brushes.SteelBlue, 0, 0, width, height)
            End Using
            Select Case Path.GetExtension(name).ToLower
                Case ".webp" : IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "sample.webp"), file) ' 80 x 30
                Case ".png" : bmp.Save(file, Imaging.ImageFormat.Png)
                Case ".gif" : bmp.Save(file, Imaging.ImageFormat.Gif)
                Case ".bmp" : bmp.Save(file, Imaging.ImageFormat.Bmp)
                Case Else : bmp.Save(file, Imaging.ImageFormat.Jpeg)
            End Select
        End Using
        Return file
    End Function

    ''' <summary>The width and height of every page's MediaBox, in page order.</summary>
    Protected Shared Function Pdf_Pages(ByVal pdf As String) As List(Of SizeF)
        Dim text As String = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(pdf))
        Return Regex.Matches(text, "/MediaBox\s*\[\s*0 0 ([\d.]+) ([\d.]+)\s*\]").Cast(Of Match).
            Select(Function(m) New SizeF(CSng(m.Groups(1).Value), CSng(m.Groups(2).Value))).ToList
    End Function
End Class
