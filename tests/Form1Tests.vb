Imports System.IO
Imports System.Xml
Imports Xunit

' Drives the program as a user does: Form1 shown, its buttons clicked, the dialogs that open answered.
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly mstrOldFolder As String = Directory.GetCurrentDirectory()
    ' One fixed folder, made anew for each test: Mono's file dialog opens in the last folder it
    ' saw, also in a later run, and fails when that folder is missing.
    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "WindowsApplication1.Tests")
    Private ReadOnly mstrOrderFile As String = Path.Combine(mstrFolder, "c:\order.xml")

    Public Sub New()
        ' Each test in a working folder of its own, where c:\order.xml lands.
        If Directory.Exists(mstrFolder) Then Directory.Delete(mstrFolder, True)
        Directory.CreateDirectory(mstrFolder)
        Directory.SetCurrentDirectory(mstrFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            frm.Close()
        Next
        Directory.SetCurrentDirectory(mstrOldFolder)
    End Sub

    ' Runs work; every form that opens meanwhile is handed once to answer. Returns those forms' titles.
    Private Shared Function Answering(ByVal work As Action, ByVal answer As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of Form)
        Dim before As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        Using tmrAnswer As New Timer With {.Interval = 200}
            AddHandler tmrAnswer.Tick,
                Sub()
                    For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If frm.Visible AndAlso Not before.Contains(frm) AndAlso Not seen.Contains(frm) Then
                            seen.Add(frm)
                            answer(frm)
                        End If
                    Next
                End Sub
            tmrAnswer.Start()
            work()
        End Using
        Return seen.Select(Function(frm) frm.Text).ToList()
    End Function

    Private Shared Function Find(Of T As Control)(ByVal parent As Control) As IEnumerable(Of T)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(ctl) If(TypeOf ctl Is T, {CType(ctl, T)}, Find(Of T)(ctl)))
    End Function

    Private Shared Sub ClickButton(ByVal frm As Form, ByVal strText As String)
        Find(Of Button)(frm).First(Function(btn) btn.Text = strText).PerformClick()
    End Sub

    Private Shared Function ShownForm1() As Form1
        Dim frm As New Form1()
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ' Clicks "..." and answers the file dialog: picks strFile, or cancels when it is Nothing.
    Private Shared Function Browse(ByVal frm As Form1, ByVal strFile As String) As List(Of String)
        Return Answering(Sub() CType(frm.Controls("ButtonBrowse"), Button).PerformClick(),
                         Sub(dlg)
                             If strFile Is Nothing Then
                                 ClickButton(dlg, "Cancel")
                             Else
                                 Find(Of ComboBox)(dlg).First(Function(cbo) cbo.Text = "").Text = strFile
                                 ClickButton(dlg, "Open")
                             End If
                         End Sub)
    End Function

    ' Clicks "Tee tellimuse fail"; returns the texts of the message boxes it showed, each answered OK.
    ' Mono draws a message box's text itself and keeps it in the field msgbox_text.
    Private Shared Function MakeOrder(ByVal frm As Form1) As List(Of String)
        Dim texts As New List(Of String)
        Answering(Sub() CType(frm.Controls("ButtonMakeOrder"), Button).PerformClick(),
                  Sub(box)
                      texts.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                      ClickButton(box, "OK")
                  End Sub)
        Return texts
    End Function

    Private Function CsvFile(ByVal ParamArray strLines() As String) As String
        Dim strFile As String = Path.Combine(mstrFolder, "input.csv")
        File.WriteAllLines(strFile, strLines)
        Return strFile
    End Function

    <Fact>
    Public Sub StartOpensForm1AndClosingItEndsTheRun()
        Dim mainForms As New List(Of Form)
        Answering(Sub() GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}}),
                  Sub(frm)
                      mainForms.Add(frm)
                      frm.Close()
                  End Sub)
        Assert.IsType(Of Form1)(Assert.Single(mainForms))
    End Sub

    <Fact>
    Public Sub BrowseKeepsThePickedFileAndCancelKeepsIt()
        Dim strFile As String = CsvFile("x")
        Dim frm As Form1 = ShownForm1()
        Assert.Equal({"Select File"}, Browse(frm, strFile))
        Assert.Equal(strFile, frm.Controls("txtInputCSVFile").Text)
        Assert.Single(Browse(frm, Nothing))
        Assert.Equal(strFile, frm.Controls("txtInputCSVFile").Text)
    End Sub

    <Fact>
    Public Sub MakeOrderWritesTheInvoice()
        Dim frm As Form1 = ShownForm1()
        Browse(frm, CsvFile("2026-12-16 10:30,SND,RCV,B1,S1,I1,D1,REG,INV-9,ORD-7,100,20,21,121",
                            "1,Apple,A-1,G1,2.50,4,10,20,2,12",
                            "2,Pear,P-2,G2,3.00,5,15,20,3,18"))
        Assert.Equal({"Ok"}, MakeOrder(frm))
        Dim doc As New XmlDocument()
        doc.LoadXml(File.ReadAllText(mstrOrderFile))
        ' The texts of an element's descendants, in document order.
        Dim texts = Function(strPath As String) String.Join(" ", doc.SelectNodes(strPath & "//text()").Cast(Of XmlNode)().Select(Function(n) n.Value))
        Assert.Equal("2026-12-16 SND RCV", texts("/E-Document/Header"))
        Assert.Equal("invoice", texts("//DocumentType"))
        Assert.Equal("B1 S1 I1 D1 REG", texts("//DocumentParties"))
        Assert.Equal("arve INV-9 2026-12-16 2026-12-16 10:30 2026-12-16 ORD-7", texts("//DocumentInfo"))
        Assert.Equal("order", doc.SelectSingleNode("//SourceDocument/@type").Value)
        Assert.Equal("100 100 20 21 121", texts("//DocumentSumGroup"))
        Assert.Equal(2, doc.SelectNodes("//DocumentItem").Count)
        Assert.Equal("1 Apple A-1 G1 tk 2.50 tk 4 2.50 10 10 20 2 12", texts("(//DocumentItem)[1]"))
        Assert.Equal("2 Pear P-2 G2 tk 3.00 tk 5 3.00 15 15 20 3 18", texts("(//DocumentItem)[2]"))
    End Sub

    <Fact>
    Public Sub MakeOrderShowsTheErrorInsteadOfOk()
        Dim frm As Form1 = ShownForm1()
        Assert.NotEqual("Ok", Assert.Single(MakeOrder(frm)))
        Assert.False(File.Exists(mstrOrderFile))
        Browse(frm, CsvFile("2026-12-16,SND,RCV,B1,S1,I1,D1,REG,INV-9,ORD-7,100,20,20,120", "1,Apple,A-1,G1,2.50,4,10,20,2"))
        Assert.NotEqual("Ok", Assert.Single(MakeOrder(frm)))
        ' The file was read this time: the output was opened before the short line failed.
        Assert.True(File.Exists(mstrOrderFile))
    End Sub
End Class
