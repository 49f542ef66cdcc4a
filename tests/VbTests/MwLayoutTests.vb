Imports System.Drawing.Printing
Imports MapWindow.Layout.Elements

Public Class MwLayoutTests
    ''' <summary>
    ''' Test data is read from data/layout beside the test assembly.
    ''' </summary>
    Private Shared ReadOnly Data As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "layout")

    ''' <summary>Starts the plug-in in the host and opens the generator from its menu item.</summary>
    Private Shared Function OpenGenerator(ByVal host As Host.MainForm) As Form
        host.StartPlugin(New mwLayout.clsLayoutPlugin())
        host.ItemClicked("mnuAtlasGenerator")
        ' OpenForms is searched by form Name. The result is Nothing if the generator did not open.
        Return Application.OpenForms("GenerateLayouts")
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal Name As String) As Object
        ' The search covers all nested controls. Indexing (0) throws when no control has the name.
        Return f.Controls.Find(Name, True)(0)
    End Function

    ''' <summary>Clicks a button and, in the dialog it opens, does Answer and presses its accept button.</summary>
    Private Shared Sub ClickAndAnswer(ByVal f As Form, ByVal ButtonName As String, ByVal Answer As Action(Of Form))
        ' A WinForms Timer ticks through the UI message loop, which the modal dialog keeps pumping
        ' while PerformClick blocks, so Tick can reach the dialog.
        Dim t As New Timer() With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms
                                   ' Only a visible dialog owned by f with an accept button is
                                   ' answered, so other open forms are ignored.
                                   If d.Owner Is f AndAlso d.AcceptButton IsNot Nothing AndAlso d.Visible Then
                                       ' The timer stops before answering, so a dialog is handled
                                       ' once even if closing it takes more ticks.
                                       t.Stop()
                                       Answer(d)
                                       d.AcceptButton.PerformClick()
                                       ' Leaving the loop matters because closing the dialog
                                       ' changes OpenForms, and going on with the For Each would
                                       ' throw.
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Ctl(f, ButtonName).PerformClick()
        ' This stop covers the case where no dialog ever appeared.
        t.Stop()
    End Sub

    ''' <summary>Chooses a file in the file dialog that the button opens, typing its full path.</summary>
    Private Shared Sub ChooseFile(ByVal f As Form, ByVal ButtonName As String, ByVal FileName As String)
        ' The file name is typed as a full path into the first editable (DropDown) combo box of
        ' the file dialog.
        ClickAndAnswer(f, ButtonName, Sub(d) d.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = IO.Path.Combine(Data, FileName))
    End Sub

    ''' <summary>Loads the sample template and the three districts, with the text set from NAME.</summary>
    Private Shared Sub LoadTemplateAndDistricts(ByVal f As Form)
        ChooseFile(f, "btnTemplateFile", "sample.mwl")
        ChooseFile(f, "btnShapefile", "districts.shp")
        ' Ctl returns Object, so Checked and SelectedItem are set through late binding.
        Ctl(f, "ckbModifyText").Checked = True
        Ctl(f, "cmbAttributeField").SelectedItem = "NAME"
    End Sub

    ' The districts' extents (MinX, MaxX, MinY, MaxY) and names.
    Private Shared ReadOnly Extents As Double()() = {New Double() {0, 10, 0, 10}, New Double() {10, 25, 0, 8}, New Double() {0, 18, -12, 0}}
    Private Shared ReadOnly Names() As String = {"North", "East", "South"}

    <Fact> Public Sub GenerateWritesOneLayoutPerPolygonWithItsExtentsAndName()
        Dim host As New Host.MainForm()
        Dim f As Form = OpenGenerator(host)
        ' A random temp folder keeps runs apart. It is deleted at the end only if the test reaches
        ' that line.
        Dim outDir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(outDir)
        ' The folder browser is not driven: the folder is typed before the files are chosen.
        Ctl(f, "txtBoxOutputFolder").Text = outDir
        LoadTemplateAndDistricts(f)
        Ctl(f, "btnGenerate").PerformClick()
        ' Output names are the template's base name plus the feature index 0 to 2. They are sorted
        ' because GetFiles gives no fixed order.
        Assert.Equal({"sample0.mwl", "sample1.mwl", "sample2.mwl"}, IO.Directory.GetFiles(outDir).Select(AddressOf IO.Path.GetFileName).OrderBy(Function(n) n).ToArray())
        For i As Integer = 0 To 2
            Dim root As XElement = XDocument.Load(IO.Path.Combine(outDir, "sample" & i & ".mwl")).Root
            Dim map As XElement = root.Element("Map")
            Assert.Equal(Extents(i), {"MinX", "MaxX", "MinY", "MaxY"}.Select(Function(a) CDbl(map.Attribute(a))).ToArray())
            Assert.Equal(Names(i), CStr(root.Element("Text").Attribute("Text")))
            ' The first element named Element must be the template's legend, carried into each
            ' output.
            Assert.Equal("Legend", CStr(root.Element("Element").Attribute("Name")))
        Next
        host.Close()
        IO.Directory.Delete(outDir, True)
    End Sub

    <Fact> Public Sub ATemplateWithoutAMapStillPreviewsAndGeneratesItsText()
        Dim host As New Host.MainForm()
        Dim f As Form = OpenGenerator(host)
        Dim outDir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(outDir)
        Ctl(f, "txtBoxOutputFolder").Text = outDir
        ' nomap.mwl holds one text element and no map element.
        ChooseFile(f, "btnTemplateFile", "nomap.mwl")
        ChooseFile(f, "btnShapefile", "districts.shp")
        Ctl(f, "ckbModifyText").Checked = True
        Ctl(f, "cmbAttributeField").SelectedItem = "NAME"
        ' Value 1 is the second feature, East.
        Ctl(f, "upDownFeature").Value = 1
        Ctl(f, "btnPreview").PerformClick()
        ' With no map element in the template, the preview still sets the chosen text element from
        ' NAME.
        Assert.Equal("East", CType(Ctl(f, "cmbTextElement").SelectedItem, LayoutText).Text)
        Ctl(f, "btnGenerate").PerformClick()
        For i As Integer = 0 To 2
            Assert.Equal(Names(i), CStr(XDocument.Load(IO.Path.Combine(outDir, "nomap" & i & ".mwl")).Root.Element("Text").Attribute("Text")))
        Next
        host.Close()
        IO.Directory.Delete(outDir, True)
    End Sub

    <Fact> Public Sub PreviewSetsTheChosenShapesEnvelopeAndTextWithoutAnOutputFolder()
        Dim host As New Host.MainForm()
        Dim f As Form = OpenGenerator(host)
        LoadTemplateAndDistricts(f)
        ' Generate stays disabled while no output folder is set, but Preview still works.
        Assert.False(Ctl(f, "btnGenerate").Enabled)
        ' Value 2 is South, whose extents are 0, 18, -12, 0.
        Ctl(f, "upDownFeature").Value = 2
        Ctl(f, "btnPreview").PerformClick()
        Dim env As MapWindow.Geometries.Envelope = CType(Ctl(f, "cmbMapElement").SelectedItem, mwLayout.LayoutMapMW4).Envelope
        Assert.Equal(Extents(2), {env.MinX, env.MaxX, env.MinY, env.MaxY})
        Assert.Equal("South", CType(Ctl(f, "cmbTextElement").SelectedItem, LayoutText).Text)
        host.Close()
    End Sub

    <Fact> Public Sub PageSetupChangesTheLayoutsPaperAndTheShownPageSize()
        Dim host As New Host.MainForm()
        Dim f As Form = OpenGenerator(host)
        ' The label shows the default printer's name, which a new PrinterSettings reports.
        Assert.Equal(New PrinterSettings().PrinterName, Ctl(f, "lblPrinterName").Text)
        Dim chosen As PaperSize = Nothing
        ClickAndAnswer(f, "btnPageSetup", Sub(d)
                                              Dim cmb As ComboBox = d.Controls.OfType(Of ComboBox)().First()
                                              ' Choosing index 1 when 0 is selected, and 0
                                              ' otherwise, makes sure the paper actually changes.
                                              cmb.SelectedIndex = If(cmb.SelectedIndex = 0, 1, 0)
                                              chosen = CType(cmb.SelectedItem, PaperSize)
                                          End Sub)
        ' PaperSize is in hundredths of an inch. For example 850 by 1100 becomes 8.5" X 11",
        ' formatted by Double.ToString in the current culture.
        Assert.Equal((chosen.Width / 100).ToString & """ X " & (chosen.Height / 100).ToString & """", Ctl(f, "lblPageSize").Text)
        host.Close()
    End Sub
End Class
