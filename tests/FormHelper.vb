<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Makes the main form as the start does, and answers the modal dialogs that its handlers open
''' from a timer on the form's own thread.
''' </summary>
Module FormHelper
    Friend ReadOnly OutDir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    Friend ReadOnly IniPath As String = Path.Combine(Application.StartupPath, "LANBENO.ini")

    ''' <summary>
    ''' A shown frmLANBENO over a LANBENO.ini with empty keys, the current folder where MapMarker is.
    ''' </summary>
    Friend Function NewMainForm() As LANBENO.frmLANBENO
        File.WriteAllText(IniPath, "OpenDir=" & vbCrLf & "SaveDir=" & vbCrLf)
        LANBENO.mLANBENO.sOpenDir = "" : LANBENO.mLANBENO.sSaveDir = ""
        Environment.CurrentDirectory = OutDir
        Dim f As New LANBENO.frmLANBENO
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Runs each answer in turn on the topmost form that was not open before, once it is another
    ''' form than the one answered last.
    ''' </summary>
    Friend Sub Answer(ParamArray answers() As Action(Of Form))
        Dim before As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim last As Form = Nothing
        Dim t As New Timer With {.Interval = 150}
        Dim i As Integer = 0
        AddHandler t.Tick, Sub()
                               Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso Not before.Contains(x))
                               If top Is Nothing OrElse top Is last Then Exit Sub
                               last = top
                               i += 1
                               If i = answers.Length Then t.Stop()
                               ' Run after the tick, so that a dialog which the answer opens gets its own tick.
                               Dim answer = answers(i - 1)
                               top.BeginInvoke(Sub() answer(top))
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Clicks the button of that text.
    ''' </summary>
    Friend Function Press(ByVal sButton As String) As Action(Of Form)
        Return Sub(frm) FindAll(frm).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sButton).PerformClick()
    End Function

    ''' <summary>
    ''' Types sText into the dialog's text box (or a file dialog's file name box) and clicks sButton.
    ''' </summary>
    Friend Function Type(ByVal sText As String, ByVal sButton As String) As Action(Of Form)
        Return Sub(frm)
                   Dim box As Control = FindAll(frm).FirstOrDefault(Function(c) TypeOf c Is TextBox)
                   If box Is Nothing Then box = FindAll(frm).Where(Function(c) c.GetType Is GetType(ComboBox)).ElementAt(1)
                   box.Text = sText
                   Press(sButton)(frm)
               End Sub
    End Function

    Friend Function FindAll(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(FindAll(k)))
    End Function

    Friend Function TempFile(ByVal sName As String, ByVal sText As String) As String
        Dim p As String = Path.Combine(Path.GetTempPath(), sName)
        File.WriteAllText(p, sText)
        Return p
    End Function

    ''' <summary>
    ''' Calls a protected On... method of a control, as its window does on mouse or key input.
    ''' </summary>
    Friend Sub Raise(ByVal c As Control, ByVal sMethod As String, ByVal e As EventArgs)
        c.GetType.GetMethod(sMethod, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {e.GetType}, Nothing).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' Three OTUs on a tree with lengths; latitude varies most, so File > Open sorts them A, C, B.
    ''' </summary>
    Friend Const OneFile As String = "# comment" & vbLf & "((A:1,B:2):1,C:3);" & vbLf & _
        "A" & vbTab & "10" & vbTab & "0" & vbLf & "B, 30, 1" & vbLf & "C   20  2" & vbLf & vbLf

    ''' <summary>
    ''' File > Open on OneFile, its dialogs answered.
    ''' </summary>
    Friend Function OpenedForm() As LANBENO.frmLANBENO
        Dim f = NewMainForm()
        Answer(Type(TempFile("one.lanbeno", OneFile), "Open"), Press("OK"))
        f.mnuFileOpen.PerformClick()
        Return f
    End Function

    Friend Function RoutePoints(ByVal f As LANBENO.frmLANBENO) As List(Of GMap.NET.PointLatLng)
        Return f.myMap.Overlays(1).Routes(0).Points
    End Function
End Module
