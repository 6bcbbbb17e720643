' Writes and reads a small settings file, named by GLOBAL_INI_FILENAME, in the folder returned by
' GetAndCreateAppDataPath(True). CreateAndSaveGlobalINIIfNotExists writes caller-supplied text
' only when the file is absent or overwriting is requested. LoadGlobalINIValuesIntoHT parses up to
' three leading lines into a Hashtable with fixed keys. Both report failures through the ByRef
' sErr string rather than by throwing.
Imports Ralvaria.Utilities

Public Module modGlobalXPEINI
    Public Const GLOBAL_INI_FILENAME As String = "default_settings.ini"

    Public Function CreateAndSaveGlobalINIIfNotExists(bOverwrite As Boolean, sText As String, ByRef sErr As String) As Boolean
        Dim bSuccess As Boolean = False
        Dim strFullPath As String = ""

        Try
            ' The file name is appended with no separator, so the returned folder must already end
            ' with one; a failure here returns False before any write.
            strFullPath = GetAndCreateAppDataPath(True) & GLOBAL_INI_FILENAME
        Catch ex As Exception
            sErr = ex.Message
            Return False
        End Try

        ' An existing file without bOverwrite counts as success and leaves sErr unchanged.
        If Not System.IO.File.Exists(strFullPath) Or bOverwrite = True Then
            Try
                System.IO.File.WriteAllText(strFullPath, sText)
                bSuccess = True
            Catch ex As Exception
                sErr = ex.Message
                bSuccess = False
            End Try
        Else
            bSuccess = True
        End If

        Return bSuccess
    End Function

    'Funciton to read the example path below and get a hashtable of values back.
    'C:\ProgramData\Ralvaria\XPressEntryClient\default_settings.ini

    'LINE1 and 1 only - Connection type,Connection String
    'LINE2 and 2 only - Synchronizer Method,Master IP

    Public Function LoadGlobalINIValuesIntoHT(ByRef sErr As String, Optional sProvidedPath As String = "") As Hashtable
        Dim ht As Hashtable = Nothing
        Dim strPath As String = ""

        If sProvidedPath = "" Then
            strPath = GetAndCreateAppDataPath(True) & GLOBAL_INI_FILENAME
        Else
            ' A supplied path must also end with a separator, because the file name is appended
            ' directly.
            strPath = sProvidedPath & GLOBAL_INI_FILENAME
        End If

        Try
            If System.IO.File.Exists(strPath) Then
                Dim sAllLines() As String = System.IO.File.ReadAllLines(strPath)

                If sAllLines.Length > 0 Then

                    Dim sLine As String = sAllLines(0)

                    ' InStr is 1-based, so i is the comma's position; for "SQL,Server=x" i is 4,
                    ' Substring(0, 3) gives "SQL" and Substring(4) gives "Server=x". Only the
                    ' first comma splits, so later commas stay in the second value.
                    Dim i As Integer = InStr(sLine, ",")
                    ' With no comma on line one, ht stays Nothing and sErr is left unset, so
                    ' callers see Nothing with no message.
                    If (i > 0) Then
                        ht = New Hashtable
                        ht.Item("ConnectionType") = sLine.Substring(0, i - 1)
                        ht.Item("ConnectionString") = sLine.Substring(i)
                        If (sAllLines.Length > 1) Then
                            sLine = sAllLines(1)
                            i = InStr(sLine, ",")
                            ' A second line without a comma adds no synchronizer keys, but line
                            ' three is still read.
                            If (i > 0) Then
                                ht.Item("SynchronizerMethod") = sLine.Substring(0, i - 1)
                                ht.Item("SynchronizerMachineName") = sLine.Substring(i)
                            End If
                            ' Line 3: Service Certificate Identity (null if not present or blank)
                            If (sAllLines.Length > 2 AndAlso Not String.IsNullOrEmpty(sAllLines(2))) Then
                                ht.Item("ServiceCertificateIdentity") = sAllLines(2)
                            End If
                        End If
                    End If
                End If
            Else
                sErr = "INI File doesn't exist at path: " & strPath
            End If

        Catch ex As Exception
            sErr = ex.Message
            ' Any read failure discards partly filled values so callers never get a half-parsed
            ' table.
            ht = Nothing
        End Try

        Return ht
    End Function

End Module
