''' <summary>
''' Recursively deletes every immediate subdirectory of the working directory except ChartsData and
''' Downloads, but only when the working path contains a fixed marker; failures are written to Trace
''' rather than thrown.
''' </summary>
Module Module1

    Sub Main()
        Try
            Dim x As Integer
            Dim restoredirectories() As String, currdirectory As String

            currdirectory = System.IO.Directory.GetCurrentDirectory.ToString
            ' The path is upper-cased first, so the marker match ignores case.
            If currdirectory.Trim.ToUpper.IndexOf("FASTRADE") > -1 Then
                restoredirectories = System.IO.Directory.GetDirectories(currdirectory)
                For x = 0 To restoredirectories.Length - 1 Step 1
                    ' Removing the parent path and separator leaves the bare folder name, so
                    ' C:\App\chartsdata becomes CHARTSDATA and is kept.
                    If Not restoredirectories(x).Replace(currdirectory + IO.Path.DirectorySeparatorChar, "").Trim.ToUpper = "ChartsData".ToUpper AndAlso Not restoredirectories(x).Replace(currdirectory + IO.Path.DirectorySeparatorChar, "").Trim.ToUpper = "Downloads".ToUpper Then
                        ' Each directory gets its own Try, so one failed delete doesn't stop the
                        ' loop.
                        Try
                            ' True removes all contents, not just empty folders.
                            System.IO.Directory.Delete(restoredirectories(x), True)
                        Catch ex As Exception
                            Trace.WriteLine("Error in Delete Directory" + restoredirectories(x) + "   " + ex.Message)
                        End Try


                    End If
                Next x
            End If
        Catch ex As Exception
            Trace.WriteLine("Error in Delete Directories" + ex.Message)
        End Try
    End Sub

End Module
