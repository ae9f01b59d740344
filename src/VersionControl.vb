' Raises the version in a project's AssemblyInfo file from inside Visual Studio.
' BuildNumberAutomation finds the C# and VB projects whose names occur in the building project's
' file name and passes each AssemblyInfo path to ModifyBuildNumber. That method reads the file and
' walks regex matches from the AssemblyVersion(" token onward. It adds one to the build part,
' replaces the revision part with a day-and-month stamp from CalculateBuildNumber, and writes the
' file back. The caller must set the public DTE and OutputWindowPane fields first, because project
' lookup uses DTE and every message goes to the pane.
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports EnvDTE

Public Class VersionControl

#Region "Variables"
    Public DTE As EnvDTE.DTE
    ''' <summary>
    ''' Receives every status and error message, so it must be set before any method here logs.
    ''' </summary>
    Public OutputWindowPane As EnvDTE.OutputWindowPane
    ' Variables
    Private ReadOnly theProjectStartingDate As New DateTime(2003, 6, 22)
    Private ReadOnly theAssemblyInfoFilePathvb As String = "AssemblyInfo.vb"
    Private ReadOnly theAssemblyInfoFilePathcsharp As String = "AssemblyInfo.cs"
    Private weHitGold As String = "AssemblyVersion("""
    ''' <summary>
    ''' Matches the AssemblyVersion(" token, any run of digits or a lone asterisk, so 1.0.9.1234
    ''' yields the token followed by 1, 0, 9 and 1234 as separate matches.
    ''' </summary>
    Private theVersionString As String = "AssemblyVersion\(""|[0-9]+|\*"
    Private ReadOnly theBuildSolution As Boolean = False
#End Region
#Region "Build Number Automation"
    ' This is the entry method to issue versioning information in assembly information file
    Public Sub BuildNumberAutomation(ByVal theBuildingProjectFileName As String)
        Try
            '' Construct out master file list
            Dim p1 As Project
            Dim projectfullpath As String
            ' Projects.DTE leads back to the root object, whose GetObject call returns the C#
            ' project collection; VB projects follow in a second loop.
            For Each p1 In DTE.Solution.Projects.DTE.GetObject("CSharpProjects")
                ' FullPath is joined to the file name with no separator added, so the AssemblyInfo
                ' path resolves only if FullPath already ends in one.
                projectfullpath = CStr(p1.Properties.Item("FullPath").Value)
                ' A project qualifies when its name appears anywhere in the given file name, so
                ' App also matches MyApp.csproj and one call can update several projects.
                If theBuildingProjectFileName.IndexOf(p1.Name) >= 0 Then
                    ModifyBuildNumber(projectfullpath + theAssemblyInfoFilePathcsharp, p1.Name)
                End If
            Next
            ' VB Projects
            For Each p1 In DTE.Solution.Projects.DTE.GetObject("VBProjects")
                projectfullpath = CStr(p1.Properties.Item("FullPath").Value)
                If theBuildingProjectFileName.IndexOf(p1.Name) >= 0 Then
                    ModifyBuildNumber(projectfullpath + theAssemblyInfoFilePathvb, p1.Name)
                End If
            Next
        Catch ex As Exception
            WriteToOutputBuildPane("Unknown Build Number Automation error captured : " & ex.Message)
            Exit Sub
        End Try
        If theBuildSolution = True Then
            Me.DTE.ExecuteCommand("Build.BuildSolution", "")
        End If

    End Sub
#End Region

#Region "Modify Assembly Information"
    ' Modify the assemblyinformation.vb file to build the new build number
    Private Sub ModifyBuildNumber(ByVal aFilePath As String, ByVal aProjectName As String)
        Try
            WriteToOutputBuildPane("...Updating Version Info for " + aProjectName + "...")

            ' Open the file
            Dim aFileContent As String = ReadFileContent(aFilePath)

            ' The matches are computed once on the original text, so their Index values stay
            ' relative to it while aFileContent is edited below.
            Dim aRegExp As Regex = New Regex(theVersionString)
            Dim aRegExpMatchColl As MatchCollection = aRegExp.Matches(aFileContent)
            Dim aMatch As Match

            ' Variable instantiation
            Dim BuildNumber As String
            ' Starts at -1 so the AssemblyVersion token becomes index 0 and the four version parts
            ' become 1 to 4.
            Dim aCurrentMatchIndex As Integer = -1
            Dim itIsANonRev As Boolean = False
            Dim isWithinMatch As Boolean = False
            Dim theCurrentBuildCount As Integer

            For Each aMatch In aRegExpMatchColl
                ' If we hit our version, jump in !
                If aMatch.Value = weHitGold Then
                    isWithinMatch = True
                    BuildNumber = CalculateBuildNumber()
                End If

                ' If we are in our version info area
                If isWithinMatch = True Then

                    ' Increment our match counter to know where we are in the string
                    aCurrentMatchIndex = aCurrentMatchIndex + 1

                    ' 0 is the start of the assembly versioning
                    ' 1 is the MajorVersion
                    ' 2 is the MinorVersion
                    ' 3 is the BuildNumber
                    ' 4 is the RevisionNumber

                    ' We are at the BuildNumber
                    If aCurrentMatchIndex = 3 Then
                        aFileContent = aFileContent.Remove(aMatch.Index, aMatch.Length)
                        If aMatch.Value = "*" Then
                            itIsANonRev = True
                            ' An asterisk stands for build and revision together, so it becomes
                            ' 0.0 and the revision step is skipped; for example, 1.0.* turns into
                            ' 1.0.0.0.
                            aFileContent = aFileContent.Insert(aMatch.Index, "0.0")
                        Else
                            aFileContent = aFileContent.Insert(aMatch.Index, CStr(CInt(aMatch.Value) + 1))
                            ' Records how many characters the build grew by, so the revision's
                            ' original Index can be shifted; for example, 9 to 10 gives 1.
                            theCurrentBuildCount = CStr(CDbl(aMatch.Value) + 1).Length - aMatch.Length
                        End If
                    End If

                    ' We are at the RevisionNumber
                    If aCurrentMatchIndex = 4 Then
                        If Not itIsANonRev = True Then
                            ' For 1.0.9.1234, the revision now starts one character later because
                            ' 9 became 10. Its four digits are replaced there by the stamp, giving
                            ' 1.0.10.0507 for day 5 of month 7.
                            aFileContent = aFileContent.Remove(aMatch.Index + theCurrentBuildCount, aMatch.Length)
                            aFileContent = aFileContent.Insert(aMatch.Index + theCurrentBuildCount, BuildNumber)
                        End If
                    End If
                End If
            Next

            ' Write the file
            If WriteFileContent(aFilePath, aFileContent) = True Then
                WriteToOutputBuildPane("Updated version information successfully.")
            Else
                WriteToOutputBuildPane("Failed to update version information.")
            End If

        Catch e As Exception
            WriteToOutputBuildPane("Critical error building the version number " & e.Message)
        End Try
    End Sub
    ' Read the full content of a file and return it
    Private Function ReadFileContent(ByVal aFilePath As String) As String
        Dim aStream As IO.FileStream
        Dim aReader As IO.StreamReader
        Try
            ' FileShare.ReadWrite lets the read proceed while another process holds the file open
            ' for writing.
            aStream = New IO.FileStream(aFilePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            aReader = New IO.StreamReader(aStream)
        Catch ex As IO.FileNotFoundException
            WriteToOutputBuildPane("Could not find file to read: " & aFilePath)
            ' Only a missing file is handled here. The Nothing result makes the caller's Regex
            ' call fail into its catch, and other open errors reach that catch directly.
            Return Nothing
        End Try

        Dim fileContent As String
        fileContent = aReader.ReadToEnd
        aReader.Close()
        Return fileContent
    End Function
    ' Write content to a file
    Private Function WriteFileContent(ByVal aFilePath As String, ByVal aFileContent As String) As Boolean
        Try
            WriteFileContent = False
            ' Write to the file
            Dim aStream As IO.FileStream
            Dim aWriter As IO.StreamWriter

            ' Open the file stream
            Try
                aStream = New IO.FileStream(aFilePath, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.Read)
                aWriter = New IO.StreamWriter(aStream)
            Catch ex As IO.FileNotFoundException
                WriteToOutputBuildPane("Could not find file to write: " & aFilePath)
                Exit Function
            End Try

            Try
                ' Write to that file
                aWriter.Write(aFileContent)
                ' Opening with FileMode.Open writes over the old bytes in place, so the file is
                ' cut to the new length to drop any leftover tail when the text shrinks.
                aWriter.BaseStream.SetLength(aFileContent.Length)

                aWriter.Flush()

            Finally
                ' Always close the streamwriter
                aWriter.Close()
            End Try

            Return True

        Catch ex As Exception
            WriteToOutputBuildPane("Unable to update assemblyinfo file : " & aFilePath & ", Reason : " & ex.Message)
            Return False
        End Try
    End Function
#End Region

#Region "Calculating Build Number"
    ' Calculate the build number
    Private Function CalculateBuildNumber() As String
        Dim theBuildNumber As String = ""
        Dim theCurrentDate As DateTime = DateTime.Now
        Try
            Dim diffDate As New TimeSpan
            Dim prevDate As New DateTime

            Dim diffMonth As Integer = theCurrentDate.Month - theProjectStartingDate.Month
            Dim diffDay As Integer = theCurrentDate.Day - theProjectStartingDate.Day

            ' When today's day precedes the start day, the code steps back one current-month
            ' length and forward by the shortfall. For example, day 10 of a 31-day month against
            ' start day 22 lands on day 22 of the previous month, leaving 19 days.
            If diffDay < 0 Then
                diffDate = New TimeSpan(System.DateTime.DaysInMonth(theCurrentDate.Year, theCurrentDate.Month), 0, 0, 0)
                prevDate = theCurrentDate.Subtract(diffDate)
                diffDate = New TimeSpan(-diffDay, 0, 0, 0)
                prevDate = prevDate.Add(diffDate)

                diffMonth = CInt(DateDiff(DateInterval.Month, theProjectStartingDate, prevDate))
                diffDay = CInt(DateDiff(DateInterval.Day, prevDate, theCurrentDate))
            End If

            ' The result uses only the current day and then the month, each padded to two digits,
            ' so day 5 of month 7 gives 0507.
            theBuildNumber = theBuildNumber & Format(theCurrentDate.Day, "00")
            theBuildNumber = theBuildNumber & Format(theCurrentDate.Month, "00")
            Return theBuildNumber
        Catch e As Exception
            ' After logging, the function ends without a Return and so yields Nothing.
            WriteToOutputBuildPane("Error calculating the Build Number : " & e.Message)
        End Try
    End Function
#End Region

#Region "Logging"
    ' Used to log the file write process!
    Public Sub WriteToLogFile(ByVal msg_text As String)
        Dim SolutionFullName As String = DTE.Solution.FullName
        ' Replaces the solution's extension, so App.sln logs to App.log.txt in the same folder;
        ' AppendText creates the file if it is absent.
        SolutionFullName = System.IO.Path.ChangeExtension(SolutionFullName, ".log.txt")
        Try
            Dim outfile As IO.StreamWriter
            ' Append all the information to the Solution File Name ".log.txt"
            outfile = IO.File.AppendText(SolutionFullName)
            outfile.WriteLine(msg_text)
            outfile.Close()
        Catch ex As Exception
            WriteToOutputBuildPane("Log file write failed : " & ex.Message)
        End Try
    End Sub
    ' Write to the build pane
    Public Sub WriteToOutputBuildPane(ByVal msg_text As String)
        ' Each message ends in a line feed so successive calls land on separate lines.
        OutputWindowPane.OutputString(msg_text & vbLf)
    End Sub
#End Region
End Class
