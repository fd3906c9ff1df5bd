Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Drawing.Imaging.Encoder
Imports System.Runtime.InteropServices
Imports ConversionStorage
Namespace ElteRix
''' <summary>
''' Splits multipage TIFF images into one file per page, each saved with CCITT Group 4 compression.
''' </summary>
Public Class TIFFUtility

    ''' <summary>
    ''' Called once per page before that page is saved; the bitmap is passed ByRef, so whatever
    ''' image the handler leaves in the variable is what gets saved.
    ''' </summary>
    Public Delegate Sub AnnotationHandler(ByRef image As Bitmap, docNumber As String, page As Integer)


    ''' <summary>
    ''' Splits a multipage TIFF file into individual single page TIFF files, appending a page number suffix for each
    ''' </summary>
    ''' <param name="multiPageFile">The full path and filename of the multi-page TIFF file to split </param>
    ''' <param name="docNumber">The prefix to use for each file created from the multipage TIFF</param>
    ''' <param name="destinationPath">The path to save the exported single page TIFF files to</param>
    ''' <param name="annHandler">A delegate method to handle annotations on each page, or Nothing</param>
    Public Sub SplitMultiPageTiff(multiPageFile As String, ByVal docNumber As String, destinationPath As String, annHandler As AnnotationHandler)
        Dim tiffImage As Bitmap = Nothing
        Dim tiffImageCount As Integer
        Dim tiffEncoderParams As EncoderParameters = New EncoderParameters(1)
        Dim tiffCodecInfo As ImageCodecInfo = Nothing

        'be sure the destination path entered has a trailing backslash
        If Not destinationPath.EndsWith("\") Then
            destinationPath &= "\"
        End If

        Dim currentPage As String

        'Initialize Tiff encoder properties
        For Each codec As ImageCodecInfo In ImageCodecInfo.GetImageEncoders
            If codec.MimeType = "image/tiff" Then
                tiffCodecInfo = codec
                Exit For
            End If
        Next

        ' CCITT Group 4 is a black-and-white compression, so pages are expected to be 1 bit per
        ' pixel; a save that throws ends the method with the earlier pages already written.
        tiffEncoderParams.Param(0) = New EncoderParameter(Encoder.Compression, EncoderValue.CompressionCCITT4)


        'ensure the multipage file exists
        If File.Exists(multiPageFile) Then


            'load the multipage file into the image object
            Try
                ' A file that cannot be opened is logged and skipped; nothing is written and no
                ' exception reaches the caller.
                tiffImage = Bitmap.FromFile(multiPageFile)
            Catch ex As Exception
                'log the image that could not be opened so it can be researched
                frmMain.WriteLogEntry(docNumber & "> could not open file " & multiPageFile & ". Unable to convert image.")
            End Try

            ' Names count pages from 1 while frame indexes count from 0; document "12" with 3
            ' pages gives 12-0001.tif, 12-0002.tif and 12-0003.tif.
            If tiffImage IsNot Nothing Then
                ' Obtain the number of pages in the image 
                tiffImageCount = tiffImage.GetFrameCount(FrameDimension.Page)

                ' save each page of the current tiff image
                ' set the counter NOT at 0 but at +1 to get a 4-digit sequence number with leading zeros
                Try
                    For i = 1 To tiffImageCount
                        'set the output file name for this frame
                        currentPage = docNumber & "-" & i.ToString.PadLeft(4, "0"c) & ".tif"
                        ' Select the active frame in the image 
                        tiffImage.SelectActiveFrame(FrameDimension.Page, i - 1)

                        ' The handler gets its own variable, so a bitmap it puts in place of the
                        ' page is saved and disposed while tiffImage keeps every frame.
                        Dim annotatedImage As Bitmap = tiffImage
                        ' handle annotations if present (remember image is passed by reference)
                        If annHandler IsNot Nothing Then
                            ' The handler runs on the frame just selected, so any drawing applies to
                            ' this page only as far as the saved output is concerned.
                            annHandler.Invoke(annotatedImage, docNumber, i)
                        End If

                        ' Save the selected frame  as a TIFF
                        ' A copy holds the selected frame alone (libgdiplus saves every frame of tiffImage), and the
                        ' full path maps the backslash for libgdiplus, which opens the file itself (MONO_IOMAP).
                        Using pageImage As New Bitmap(annotatedImage)
                            pageImage.Save(Path.GetFullPath(destinationPath & currentPage), tiffCodecInfo, tiffEncoderParams)
                        End Using
                        If annotatedImage IsNot tiffImage Then annotatedImage.Dispose()

                    Next
                Finally
                    ' Dispose of the image object, also when a save throws, so the source file is released
                    tiffImage.Dispose()
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike the overload above, names join docNumber and page with an underscore and count
    ''' from startPage, as in 12_0001.tif for start page 1, and no annotation handler runs.
    ''' </summary>
    Public Sub SplitMultiPageTiff(multiPageFile As String, ByVal docNumber As String, startPage As Integer, destinationPath As String)
        Dim tiffImage As Bitmap = Nothing
        Dim tiffImageCount As Integer
        Dim tiffEncoderParams As EncoderParameters = New EncoderParameters(1)
        Dim tiffCodecInfo As ImageCodecInfo = Nothing

        'be sure the destination path entered has a trailing backslash
        If Not destinationPath.EndsWith("\") Then
            destinationPath &= "\"
        End If

        Dim currentPage As String

        'Initialize Tiff encoder properties
        For Each codec As ImageCodecInfo In ImageCodecInfo.GetImageEncoders
            If codec.MimeType = "image/tiff" Then
                tiffCodecInfo = codec
                Exit For
            End If
        Next

        tiffEncoderParams.Param(0) = New EncoderParameter(Encoder.Compression, EncoderValue.CompressionCCITT4)


        'ensure the multipage file exists
        If File.Exists(multiPageFile) Then


            'load the multipage file into the image object
            Try
                tiffImage = Bitmap.FromFile(multiPageFile)
            Catch ex As Exception
                'log the image that could not be opened so it can be researched
                frmMain.WriteLogEntry(docNumber & "> could not open file " & multiPageFile & ". Unable to convert image.")
            End Try

            If tiffImage IsNot Nothing Then
                ' Obtain the number of pages in the image 
                tiffImageCount = tiffImage.GetFrameCount(FrameDimension.Page)

                ' save each page of the current tiff image
                ' set the counter NOT at 0 but at +1 to get a 4-digit sequence number with leading zeros
                Try
                    For i = 1 To tiffImageCount
                        'set the output file name for this frame, numbered on from startPage
                        currentPage = docNumber & "_" & (startPage + i - 1).ToString.PadLeft(4, "0"c) & ".tif"
                        ' Select the active frame in the image 
                        tiffImage.SelectActiveFrame(FrameDimension.Page, i - 1)


                        ' Save the selected frame  as a TIFF
                        Using pageImage As New Bitmap(tiffImage)
                            pageImage.Save(Path.GetFullPath(destinationPath & currentPage), tiffCodecInfo, tiffEncoderParams)
                        End Using

                    Next
                Finally
                    ' Dispose of the image object, also when a save throws, so the source file is released
                    tiffImage.Dispose()
                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Handles one source record: builds its document number, creates its page folder and splits
    ''' its TIFF into that folder. Any exception only sets bImageFileSplitFailed, so callers must
    ''' check that flag.
    ''' </summary>
    Public Sub ProcessMultipageFilesInAdvance(dr As Odbc.OdbcDataReader, con As SqlClient.SqlConnection, imageFolder As String, Dept As String, iDept As Integer, status As Status)
        Dim sFile As String = String.Empty
        Dim sDocNumber As String = String.Empty
        Dim iDocID As Integer = 0
        Dim ipages = 0
        Dim iStartPage As Integer = 0
        Dim smsg As String = String.Empty
        Try
            Dim sPublicID As String = GetDataField(dr, "publicid")
            Dim sInstNumber As String = GetDataField(dr, "instrumentnumber")
            Dim sBookReel As String = GetDataField(dr, "bookreel")
            Dim sPageFrame As String = GetDataField(dr, "pageframe")
            ' Val returns 0 for blank or non-numeric text, so a missing page count does not throw
            ' here.
            Dim imagePages As Integer = CInt(Val(GetDataField(dr, "pages") & ""))
            Dim sImageDirectory As String = GetDataField(dr, "imagedirectory")

            ' Instrument "2001", book/reel "B12" and page/frame "7" give "2001B12-7", which
            ' becomes both the folder name and the page file prefix.
            sDocNumber = String.Format("{0}{1}-{2}", sInstNumber, sBookReel, sPageFrame)


            iDocID = GetDocID(con, sDocNumber, iDept)
            ' The start page is one past the pages already recorded for the document.
            iStartPage = GetDocPages(con, iDocID) + 1
            sFile = sPublicID & ".tif"
            ' The fixed image root in the stored path ends in a backslash, so imageFolder must end
            ' in one too. The last path segment is then dropped, and a path with no backslash
            ' makes Substring throw into the catch below.
            Dim sDir As String = sImageDirectory.Replace("\\192.168.1.5\", imageFolder)

            'strip the filename off the end of the directory path name
            sDir = sDir.Substring(0, sDir.LastIndexOf("\"))
            ' Dept adds a subfolder only when given, so pages go to dir\Dept\docNumber or to
            ' dir\docNumber.
            If Not String.IsNullOrEmpty(Dept) Then
                Dept = Dept & "\"
            End If
            If Not Directory.Exists(sDir & "\" & Dept & sDocNumber) Then
                Directory.CreateDirectory(sDir & "\" & Dept & sDocNumber)
            End If
            'now split the file, if required
            status.UpdateStatus("Processing multi-page images for document " & sDocNumber, False)

            ' A missing source file is skipped without setting the failure flag, and the folder
            ' created above stays behind empty.
            If File.Exists(sDir & "\" & sFile) Then
                SplitMultiPageTiff(sDir & "\" & sFile, sDocNumber, iStartPage, sDir & "\" & Dept & sDocNumber)
            End If
        Catch ex As Exception
            bImageFileSplitFailed = True
        End Try
    End Sub

End Class

End Namespace
