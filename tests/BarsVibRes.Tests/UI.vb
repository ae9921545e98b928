Imports System.Collections.Generic
Imports System.Linq
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test's form work on an STA thread whose WinForms timer answers every message box, input
''' box and file dialog that the program raises, so no test waits for a person.
''' </summary>
Friend Module UI
    ' Button texts ("No") or input-box values, used in order; when empty a box gets Yes or OK.
    Public Answers As New Queue(Of String)
    ' "title|text" of every message box answered.
    Public Seen As New List(Of String)
    ' Typed into the next file dialog's name box before its Save or Open button is clicked.
    Public SavePath As String
    Private Failure As Exception

    Public Sub Run(ByVal action As Action)
        Answers.Clear() : Seen.Clear() : Failure = Nothing : Pending = False
        Dim t As New Thread(Sub()
                                Dim tm As New System.Windows.Forms.Timer() With {.Interval = 100}
                                AddHandler tm.Tick, AddressOf Answer
                                AddHandler Application.ThreadException, Sub(s, e) Failure = e.Exception
                                tm.Start()
                                Try
                                    action()
                                Catch ex As Exception
                                    Failure = ex
                                End Try
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                    f.Close()
                                Next
                                tm.Stop()
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(240000) Then
            t.Abort()
            Throw New TimeoutException("the forms did not finish")
        End If
        If Failure IsNot Nothing Then Throw New Exception("form work failed", Failure)
    End Sub

    Public Function Find(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    Public Function Message(ByVal title As String) As String
        Return Seen.FirstOrDefault(Function(s) s.StartsWith(title & "|"))
    End Function

    ' The click is posted, so that a box it raises in turn is answered by a later tick.
    Private Function Clicked(ByVal f As Form, ByVal ParamArray texts() As String) As Boolean
        For Each tx In texts
            For Each b In f.Controls.OfType(Of Button)()
                If b.Text = tx Then
                    Pending = True
                    f.BeginInvoke(Sub()
                                      Pending = False
                                      b.PerformClick()
                                  End Sub)
                    Return True
                End If
            Next
        Next
        Return False
    End Function
    Private Pending As Boolean

    ' Answers the topmost modal window only: a box that a dialog raised comes before the dialog.
    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        If Pending Then Exit Sub
        Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(w) w.Modal)
        If f Is Nothing Then Exit Sub
        Dim kind = f.GetType().FullName
        If kind.EndsWith("MessageBoxForm") Then
            Dim fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Seen.Add(f.Text & "|" & If(fld Is Nothing, "", CStr(fld.GetValue(f))))
            If Answers.Count > 0 AndAlso Clicked(f, Answers.Peek()) Then
                Answers.Dequeue()
            Else
                Clicked(f, "Yes", "OK")
            End If
        ElseIf kind.EndsWith("DialogForm") Then
            Dim box = f.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
            If SavePath IsNot Nothing And box IsNot Nothing Then box.Text = SavePath
            SavePath = Nothing
            Clicked(f, "Save", "Open")
        Else
            Dim tb = f.Controls.OfType(Of TextBox)().FirstOrDefault()
            If tb IsNot Nothing And Answers.Count > 0 Then tb.Text = Answers.Dequeue()
            Clicked(f, "OK")
        End If
    End Sub

    ' Raises the control's mouse event ("Down", "Move" or "Up") as a press of the button would.
    Public Sub Mouse(ByVal c As Control, ByVal kind As String, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod("OnMouse" & kind, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

    ' BarsDraw, BarsVRPos6, BarsVRPos3 and BarsVRPos9 zoom to a frame dragged with the left button: dragged up
    ' and to the left, the frame keeps the press point as its corner (the zoom is declined here).
    ' Where the middle button pans, the view moves by the drag, and a later press and release
    ' without a move leaves it where it is.
    Public Sub DragsAndPans(ByVal pic As Control, ByVal pans As Boolean)
        Answers.Enqueue("No")
        Mouse(pic, "Down", MouseButtons.Left, 300, 300)
        Mouse(pic, "Move", MouseButtons.Left, 250, 260)
        Mouse(pic, "Move", MouseButtons.Left, 200, 220)
        Mouse(pic, "Up", MouseButtons.Left, 200, 220)
        Assert.Equal({200.0F, 300.0F, 220.0F, 300.0F}, {Xmouse(1), Xmouse(2), Ymouse(1), Ymouse(2)})
        If Not pans Then Exit Sub
        Dim form = pic.FindForm()
        Dim xmove = form.GetType().GetField("Xmove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Mouse(pic, "Down", MouseButtons.Middle, 100, 100)
        Mouse(pic, "Move", MouseButtons.Middle, 150, 160)
        Mouse(pic, "Up", MouseButtons.Middle, 150, 160)
        Assert.Equal(50.0F, CSng(xmove.GetValue(form)))
        Mouse(pic, "Down", MouseButtons.Middle, 200, 200)
        Mouse(pic, "Up", MouseButtons.Middle, 200, 200)
        Assert.Equal(50.0F, CSng(xmove.GetValue(form)))
    End Sub

    ' The number of dark pixels, every second one in each direction.
    Public Function Drawn(ByVal pic As Image) As Integer
        Dim bmp = CType(pic, Bitmap)
        Dim dark = 0
        For px = 0 To bmp.Width - 1 Step 2
            For py = 0 To bmp.Height - 1 Step 2
                If bmp.GetPixel(px, py).GetBrightness() < 0.5 Then dark += 1
            Next
        Next
        Return dark
    End Function

    ' A fresh folder holding copies of the test data files.
    Public Function WorkDir() As String
        Dim d = Path.Combine(Path.GetTempPath(), "bvr" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(d)
        For Each f In Directory.GetFiles(Path.Combine(DataDir(), ""))
            File.Copy(f, Path.Combine(d, Path.GetFileName(f)))
        Next
        Return d
    End Function

    Public Function DataDir() As String
        Dim d = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(d, "data"))
            d = Path.GetDirectoryName(d.TrimEnd("/"c))
        Loop
        Return Path.Combine(d, "data")
    End Function
End Module
