Namespace Helpers

    Friend Module Imaging

        Friend ReadOnly Property SupportedFormats As String
            Get
                Return VellaZa.Libraries.Comic.Utility.Imaging.SupportedFormats
            End Get
        End Property

        ''' <summary>
        ''' Saves the comic image to the file chosen in dialog, by the filter chosen there. With a
        ''' detected format the filters are Original, PNG, JPEG, GIF and BMP, and Original copies the
        ''' strip's file as-is; without one they are PNG, JPEG, GIF and BMP. The recompressed formats
        ''' are written from image.
        ''' </summary>
        Friend Sub SaveImage(ByVal image As Image, ByVal dialog As SaveFileDialog, ByVal isImageFormatDetected As Boolean)
            Dim filterIndex As Integer = dialog.FilterIndex

            Try
                If isImageFormatDetected Then
                    If filterIndex = 1 Then
                        System.IO.File.Copy(Comics.Comic.CurrentFilename, dialog.FileName, True)
                        Exit Sub
                    End If
                    ' Lines the later filters up with the layout without the Original entry.
                    filterIndex -= 1
                End If

                Dim format As System.Drawing.Imaging.ImageFormat
                Select Case filterIndex
                    Case 2
                        format = System.Drawing.Imaging.ImageFormat.Jpeg
                    Case 3
                        format = System.Drawing.Imaging.ImageFormat.Gif
                    Case 4
                        format = System.Drawing.Imaging.ImageFormat.Bmp
                    Case Else
                        format = System.Drawing.Imaging.ImageFormat.Png
                End Select

                image.Save(dialog.FileName, format)
            Catch ex As Exception
                MessageBox.Show("There was an error saving the comic image." & vbNewLine & vbNewLine & "  File: " & dialog.FileName & vbNewLine & "  Error: " & ex.Message, "Save Comic Image", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

    End Module

End Namespace
