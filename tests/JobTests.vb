Imports System.IO

Public Class JobTests
    <Fact>
    Public Sub J01_Start()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J01"))
                 Assert.Equal("Test Data and Image Conversion", main.Text)
                 Assert.Matches("^Version \d", main.lblVersion.Text)
                 Assert.Equal({"", "BIRTH", "BRANDS", "DEATH", "MARRIAGE", "MARRIAGE APPLICATIONS", "MILITARY DISCHARGE", "RECORDER", "UCC", "VITALS"}, main.cboDepartments.Items.Cast(Of String)())
                 Assert.Equal({"", "CONVERSION", "Marriage License"}, main.cboInstruments.Items.Cast(Of String)())
                 Assert.Equal({"", "RECORDER", "MARRIAGE", "MARRIAGE APPLICATIONS", "BIRTH", "DEATH"}, main.cboDeptImageList.Items.Cast(Of String)())
             End Sub)
    End Sub

    <Fact>
    Public Sub J12_ConvertDocumentsCreate()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J12"))
                 Dim t = Now
                 Dim texts = ConvertWith(main, main.chkInst, main.chkDocs)
                 Console.WriteLine("convert took " & (Now - t).TotalSeconds & " " & String.Join(";", texts))
                 Console.WriteLine(Column("J12", "SELECT DocNumber FROM Documents"))
                 Console.WriteLine(Column("J12", "SELECT Comment || ' ' || Exception FROM ConversionLog"))
             End Sub)
    End Sub

    <Fact>
    Public Sub Probe()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("P1"))
                 Dim folder = NewFolder("pick")
                 Dim texts = Answering(AddressOf main.btnSrcBrowse.PerformClick, Sub(f)
                                                                                     Console.WriteLine("dialog " & f.GetType().FullName & " " & f.Text & " buttons: " & String.Join(",", f.Controls.Cast(Of Control).Select(Function(c) c.GetType().Name & ":" & c.Text)))
                                                                                     main.dlgFolder.SelectedPath = folder
                                                                                     Press(f, "OK")
                                                                                 End Sub)
                 Console.WriteLine("texts " & String.Join(";", texts) & " box=" & main.txtSrcFiles.Text)
                 File.WriteAllText(Path.Combine(folder, "data.txt"), "x")
                 texts = Answering(AddressOf main.btnFile.PerformClick, Sub(f)
                                                                               Console.WriteLine("dialog " & f.GetType().FullName & " " & f.Text & " buttons: " & String.Join(",", f.Controls.Cast(Of Control).Select(Function(c) c.GetType().Name & ":" & c.Text)))
                                                                               CType(PrivateField(main.dlgFile, GetType(FileDialog), "fileNameComboBox"), ComboBox).Text = Path.Combine(folder, "data.txt")
                                                                               Press(f, "Open")
                                                                           End Sub)
                 Console.WriteLine("texts " & String.Join(";", texts) & " box=" & main.txtDataFile.Text)
                 texts = Answering(AddressOf main.CheckDestinationToolStripMenuItem1.PerformClick)
                 Console.WriteLine("texts " & String.Join(";", texts))
                 main.txtDate.Text = "12182026"
                 main.txtDate.Select()
                 Console.WriteLine("active " & main.ActiveControl.Name)
                 main.txtStartDoc.Select()
                 Console.WriteLine("date select " & main.txtDate.Text)
                 main.txtDate.Text = "12182026"
                 main.Activate()
                 main.txtDate.Focus()
                 Application.DoEvents()
                 Console.WriteLine("focused " & main.txtDate.Focused)
                 main.txtStartDoc.Focus()
                 Application.DoEvents()
                 Console.WriteLine("date focus " & main.txtDate.Text)
             End Sub)
    End Sub
End Class
