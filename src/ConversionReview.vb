Imports System.Data.SqlClient
Imports System.IO
Imports SolraLix

Namespace Global.ConversionReview

    ''' <summary>
    ''' The File menu's review reports. Each one reads the destination through an open connection and
    ''' writes one CSV file (opened with Excel) into the log folder, replacing an earlier one.
    ''' </summary>
    Public Module ConversionReports

        ''' <summary>
        ''' Balancing report (BalancingReport.csv). Per department: converted documents, how many of
        ''' them have a non-numeric number, the first and last numeric number, and each gap in the
        ''' numeric sequence. Gaps are also stored in ConvReviewMissingDocsDB, replacing the
        ''' department's rows of an earlier run. The ConversionLog counts by section and type follow.
        ''' Non-numeric numbers are only counted.
        ''' </summary>
        Public Sub DoConversionReport(con As SqlConnection, logFolder As String, status As Status)
            Dim bStoreGaps As Boolean = HasConversionTable(con, "ConvReviewMissingDocsDB")
            Dim summaryLines As New List(Of String) From {CsvLine("Department", "Documents", "Non-numeric Doc Numbers", "First Doc Number", "Last Doc Number", "Gaps", "Missing Numbers")}
            Dim gapLines As New List(Of String) From {"", CsvLine("Department", "Doc Number", "Expected Next Doc Number", "Next Doc Number", "Missing Count")}

            For Each dept As DataRow In GetRows(con, "SELECT ID, DeptName FROM Departments ORDER BY DeptName").Rows
                Dim sDeptName As String = dept("DeptName") & ""
                status.UpdateStatus("Balancing department " & sDeptName, True)
                If bStoreGaps Then ExecuteSql(con, "DELETE FROM ConvReviewMissingDocsDB WHERE DepartmentID = @DepartmentID", "@DepartmentID", dept("ID"))

                ' One row per document: a document with several instruments keeps its first one.
                Dim seenIDs As New HashSet(Of Integer)
                Dim numbered As New List(Of KeyValuePair(Of Long, DataRow))
                Dim iNonNumeric As Integer = 0
                For Each doc As DataRow In GetRows(con, "SELECT d.ID, d.DocNumber, d.RecordDateTime, di.Book, di.Page, di.VolCert FROM Documents d LEFT JOIN DocumentInstruments di ON di.DocumentId = d.ID WHERE d.DepartmentID = @DepartmentID ORDER BY d.ID, di.ID", "@DepartmentID", dept("ID")).Rows
                    If Not seenIDs.Add(CInt(doc("ID"))) Then Continue For
                    Dim iNumber As Long
                    If Long.TryParse(doc("DocNumber") & "", Globalization.NumberStyles.None, Nothing, iNumber) Then
                        numbered.Add(New KeyValuePair(Of Long, DataRow)(iNumber, doc))
                    Else
                        iNonNumeric += 1
                    End If
                Next
                numbered = numbered.OrderBy(Function(p) p.Key).ToList()

                Dim iGaps As Integer = 0
                Dim iMissing As Long = 0
                For i As Integer = 1 To numbered.Count - 1
                    Dim before = numbered(i - 1)
                    If numbered(i).Key <= before.Key + 1 Then Continue For
                    Dim sDocNumber As String = before.Value("DocNumber") & ""
                    ' The expected number keeps the width of a zero-padded number, e.g. 000123 -> 000124.
                    Dim sExpected As String = (before.Key + 1).ToString().PadLeft(sDocNumber.Length, "0"c)
                    Dim sNextDocNumber As String = numbered(i).Value("DocNumber") & ""
                    iGaps += 1
                    iMissing += numbered(i).Key - before.Key - 1
                    gapLines.Add(CsvLine(sDeptName, sDocNumber, sExpected, sNextDocNumber, numbered(i).Key - before.Key - 1))
                    If bStoreGaps Then
                        ExecuteSql(con, "INSERT INTO ConvReviewMissingDocsDB (DocNumber, ExpectedNextDocNumber, NextDocNumber, Book, Page, VolCert, DocID, DepartmentID, RecordingDate) VALUES (@DocNumber, @ExpectedNextDocNumber, @NextDocNumber, @Book, @Page, @VolCert, @DocID, @DepartmentID, @RecordingDate)",
                                   "@DocNumber", sDocNumber, "@ExpectedNextDocNumber", sExpected, "@NextDocNumber", sNextDocNumber,
                                   "@Book", before.Value("Book"), "@Page", before.Value("Page"), "@VolCert", before.Value("VolCert"),
                                   "@DocID", before.Value("ID"), "@DepartmentID", dept("ID"), "@RecordingDate", before.Value("RecordDateTime"))
                    End If
                Next

                summaryLines.Add(CsvLine(sDeptName, seenIDs.Count, iNonNumeric,
                                         If(numbered.Count > 0, numbered.First().Value("DocNumber"), ""),
                                         If(numbered.Count > 0, numbered.Last().Value("DocNumber"), ""), iGaps, iMissing))
            Next

            summaryLines.AddRange(gapLines)
            If HasConversionTable(con, "ConversionLog") Then
                summaryLines.Add("")
                AddRows(summaryLines, GetRows(con, "SELECT ConversionSection, Type, COUNT(*) AS LogCount FROM ConversionLog GROUP BY ConversionSection, Type ORDER BY ConversionSection, Type"), "Conversion Section", "Type", "Count")
            End If
            status.UpdateStatus("Balancing report written to " & WriteReport(logFolder, "BalancingReport.csv", summaryLines), True)
        End Sub

        ''' <summary>
        ''' Doc count report (DocCountReport.csv): documents by department and instrument, then by
        ''' department, then the total. A document with several instruments counts under each of them.
        ''' </summary>
        Public Sub DoDocCountsReport(con As SqlConnection, logFolder As String)
            Dim lines As New List(Of String)
            AddRows(lines, GetRows(con, "SELECT dp.DeptName, i.Name, COUNT(d.ID) AS DocCount FROM Documents d LEFT JOIN Departments dp ON dp.ID = d.DepartmentID LEFT JOIN DocumentInstruments di ON di.DocumentId = d.ID LEFT JOIN Instruments i ON i.ID = di.InstrumentId GROUP BY dp.DeptName, i.Name ORDER BY dp.DeptName, i.Name"), "Department", "Instrument", "Documents")
            lines.Add("")
            AddRows(lines, GetRows(con, "SELECT dp.DeptName, COUNT(d.ID) AS DocCount FROM Documents d LEFT JOIN Departments dp ON dp.ID = d.DepartmentID GROUP BY dp.DeptName ORDER BY dp.DeptName"), "Department", "Documents")
            lines.Add(CsvLine("Total", GetRows(con, "SELECT COUNT(*) AS DocCount FROM Documents").Rows(0)(0)))
            WriteReport(logFolder, "DocCountReport.csv", lines)
        End Sub

        ''' <summary>
        ''' Marriage license report (MarriageLicenseReport.csv): the count of licenses and of MARRIAGE
        ''' documents, then licenses whose DocID and RecordedDocID match no document, MARRIAGE
        ''' documents no license points to, and licenses without parties.
        ''' </summary>
        Public Sub DoMarriageLicenseBalanceReport(con As SqlConnection, logFolder As String)
            Dim problems As New Dictionary(Of String, DataTable) From {
                {"License without document", GetRows(con, "SELECT ml.LicenseNumber, ml.ID, ml.DocID, d.DocNumber FROM MarriageLicenses ml LEFT JOIN Documents d ON d.ID = ml.DocID OR d.ID = ml.RecordedDocID WHERE d.ID IS NULL ORDER BY ml.LicenseNumber")},
                {"Document without license", GetRows(con, "SELECT ml.LicenseNumber, ml.ID, d.ID, d.DocNumber FROM Documents d JOIN Departments dp ON dp.ID = d.DepartmentID LEFT JOIN MarriageLicenses ml ON ml.DocID = d.ID OR ml.RecordedDocID = d.ID WHERE dp.DeptName = @DeptName AND ml.ID IS NULL ORDER BY d.DocNumber", "@DeptName", MARRIAGE_DEPT_NAME)},
                {"License without parties", GetRows(con, "SELECT ml.LicenseNumber, ml.ID, ml.DocID, d.DocNumber FROM MarriageLicenses ml LEFT JOIN MarriageParties mp ON mp.LicenseID = ml.ID LEFT JOIN Documents d ON d.ID = ml.DocID WHERE mp.ID IS NULL ORDER BY ml.LicenseNumber")}}

            Dim lines As New List(Of String) From {
                CsvLine("Item", "Count"),
                CsvLine("Marriage licenses", GetRows(con, "SELECT COUNT(*) AS LicenseCount FROM MarriageLicenses").Rows(0)(0)),
                CsvLine(MARRIAGE_DEPT_NAME & " documents", GetRows(con, "SELECT COUNT(d.ID) AS DocCount FROM Documents d JOIN Departments dp ON dp.ID = d.DepartmentID WHERE dp.DeptName = @DeptName", "@DeptName", MARRIAGE_DEPT_NAME).Rows(0)(0))}
            For Each problem In problems
                lines.Add(CsvLine(problem.Key, problem.Value.Rows.Count))
            Next
            lines.Add("")
            lines.Add(CsvLine("Problem", "License Number", "License ID", "Doc ID", "Doc Number"))
            For Each problem In problems
                For Each row As DataRow In problem.Value.Rows
                    lines.Add(CsvLine(New Object() {problem.Key}.Concat(row.ItemArray).ToArray()))
                Next
            Next
            WriteReport(logFolder, "MarriageLicenseReport.csv", lines)
        End Sub

        ''' <summary>
        ''' Titles report (TitlesReport.csv): documents with a title number counted by instrument and
        ''' in total, then each title number used by more than one document with those documents.
        ''' </summary>
        Public Sub DoTitlesBalancingReport(con As SqlConnection, logFolder As String)
            Dim lines As New List(Of String)
            AddRows(lines, GetRows(con, "SELECT i.Name, COUNT(d.ID) AS DocCount FROM Documents d LEFT JOIN DocumentInstruments di ON di.DocumentId = d.ID LEFT JOIN Instruments i ON i.ID = di.InstrumentId WHERE d.TitleNumber <> @Empty GROUP BY i.Name ORDER BY i.Name", "@Empty", ""), "Instrument", "Documents With Title Number")
            lines.Add(CsvLine("Total", GetRows(con, "SELECT COUNT(*) AS DocCount FROM Documents WHERE TitleNumber <> @Empty", "@Empty", "").Rows(0)(0)))
            lines.Add("")
            lines.Add(CsvLine("Title Number", "Times Used", "Doc Numbers"))
            Dim titleDocs = GetRows(con, "SELECT TitleNumber, DocNumber FROM Documents WHERE TitleNumber IN (SELECT TitleNumber FROM Documents WHERE TitleNumber <> @Empty GROUP BY TitleNumber HAVING COUNT(*) > 1) ORDER BY TitleNumber, DocNumber", "@Empty", "")
            For Each title In titleDocs.Rows.Cast(Of DataRow).GroupBy(Function(r) r("TitleNumber") & "", StringComparer.OrdinalIgnoreCase)
                lines.Add(CsvLine(title.Key, title.Count, String.Join("; ", title.Select(Function(r) r("DocNumber") & ""))))
            Next
            WriteReport(logFolder, "TitlesReport.csv", lines)
        End Sub

        ''' <summary>
        ''' Logs every document that has no Images row as a Missing Image entry of the Images section
        ''' (through DataController, which the caller points at the same destination) and shows the count.
        ''' </summary>
        Public Sub FindDocumentsWithoutImages(con As SqlConnection, status As Status)
            Dim docs As DataTable = GetRows(con, "SELECT d.ID, d.DocNumber FROM Documents d LEFT JOIN Images im ON im.DocID = d.ID WHERE im.ID IS NULL ORDER BY d.ID")
            For Each doc As DataRow In docs.Rows
                status.UpdateStatus("Document without images: " & doc("DocNumber"), True)
                WriteConversionLog(CInt(doc("ID")), doc("DocNumber") & "", "", "", "", "", "Document has no images",
                                   ConversionSections.Images.ToString(), EventType.Missing_Image.ToString().Replace("_", " "))
            Next
            status.UpdateMessage("Documents without images: " & docs.Rows.Count, True)
        End Sub

        ''' <summary>
        ''' Runs sql with its parameters given as name, value pairs and returns the rows.
        ''' </summary>
        Private Function GetRows(con As SqlConnection, sql As String, ParamArray nameValues() As Object) As DataTable
            Dim dt As New DataTable
            Using da As New SqlDataAdapter(NewCommand(con, sql, nameValues))
                da.Fill(dt)
            End Using
            Return dt
        End Function

        Private Sub ExecuteSql(con As SqlConnection, sql As String, ParamArray nameValues() As Object)
            Using cmd As SqlCommand = NewCommand(con, sql, nameValues)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Function NewCommand(con As SqlConnection, sql As String, nameValues() As Object) As SqlCommand
            Dim cmd As New SqlCommand(sql, con)
            For i As Integer = 0 To nameValues.Length - 2 Step 2
                cmd.Parameters.AddWithValue(nameValues(i), If(nameValues(i + 1), DBNull.Value))
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Adds a header line and one line per row of dt.
        ''' </summary>
        Private Sub AddRows(lines As List(Of String), dt As DataTable, ParamArray headers() As Object)
            lines.Add(CsvLine(headers))
            For Each row As DataRow In dt.Rows
                lines.Add(CsvLine(row.ItemArray))
            Next
        End Sub

        ''' <summary>
        ''' One CSV line; a value holding a comma, quote or line break is quoted. DBNull gives "".
        ''' </summary>
        Private Function CsvLine(ParamArray values() As Object) As String
            Return String.Join(",", values.Select(Function(v)
                                                      Dim s As String = v & ""
                                                      Return If(s.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0, """" & s.Replace("""", """""") & """", s)
                                                  End Function))
        End Function

        ''' <summary>
        ''' Writes the lines to fileName in the log folder (UTF-8 with a byte order mark, which Excel
        ''' needs to read accented names) and returns the file's path.
        ''' </summary>
        Private Function WriteReport(logFolder As String, fileName As String, lines As List(Of String)) As String
            Dim sPath As String = Path.Combine(logFolder, fileName)
            File.WriteAllLines(sPath, lines, Text.Encoding.UTF8)
            Return sPath
        End Function

    End Module

End Namespace
