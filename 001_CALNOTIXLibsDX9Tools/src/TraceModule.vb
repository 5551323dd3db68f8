' Routes trace messages into XML log files. The module's helpers scan Trace.Listeners for
' XMLDebugLogFileWriter instances, gather them into a fresh collection, and ask each one to write
' a typed entry. TWrite instead goes through Trace itself, which these writers ignore. Each writer
' opens an XmlTextWriter and a root element in its constructor, and every WriteEntry call then
' appends one child element holding the time, the date and, depending on the overload, a source, a
' message or data. A FileClosed flag set by Close makes later writes return without touching the
' released writer.
Imports CALNOTIX.Libs.DX9Tools.Collections

#Region "Actual Code"
Module TraceModule
    ''' <summary>
    ''' A new collection is built on every call, so listeners added to or removed from
    ''' Trace.Listeners between calls are seen at once. Nothing is ever removed from it, so slots 0
    ''' to Count-1 are all filled. For example, listeners [Default, xmlA, xmlB] give [xmlA, xmlB]
    ''' with Count 2.
    ''' </summary>
    Private Function GetTracers() As XMLDebugLogFileWriterCollection
        Dim ret As New XMLDebugLogFileWriterCollection
        For ix As Integer = 0 To Trace.Listeners.Count - 1
            If TypeOf Trace.Listeners(ix) Is XMLDebugLogFileWriter Then
                ' The TypeOf test excludes Nothing, so Add's null check never throws here.
                ret.Add(Trace.Listeners(ix))
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Trace Completed Message
    ''' </summary>
    Public Sub TCompleted(ByVal Msg As String, Optional ByVal Writeline As Boolean = True)
        ' The empty Catch swallows every failure. An exception from one writer also skips the
        ' writers after it for this call.
        Try
            Dim tracer As XMLDebugLogFileWriter
            Dim colTracers = GetTracers()
            ' Count is the array length including free slots, which is safe here only because
            ' GetTracers never leaves gaps.
            For i As Integer = 0 To colTracers.Count - 1
                tracer = colTracers.Item(i)
                tracer.WriteEntry(XMLDebugLogFileWriter.EntryType.Compleated, Msg)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Trace Infomation
    ''' </summary>
    Public Sub TInfo(ByVal Msg As String)
        Try
            Dim tracer As XMLDebugLogFileWriter
            Dim colTracers = GetTracers()
            For i As Integer = 0 To colTracers.Count - 1
                tracer = colTracers.Item(i)
                tracer.WriteEntry(XMLDebugLogFileWriter.EntryType.Information, Msg)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Trace Infomation
    ''' </summary>
    ''' <param name="Msg">Message to log</param>
    ''' <param name="Source">Message source</param>
    Public Sub TInfo(ByVal Msg As String, ByVal Source As String)
        ' Same as TInfo(Msg), but the three-argument WriteEntry fills the Source element with the
        ' given text instead of an empty one.
        Try
            Dim tracer As XMLDebugLogFileWriter
            Dim colTracers = GetTracers()
            For i As Integer = 0 To colTracers.Count - 1
                tracer = colTracers.Item(i)
                tracer.WriteEntry(XMLDebugLogFileWriter.EntryType.Information, Msg, Source)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Plain Text Write
    ''' </summary>
    ''' <param name="Msg">Message</param>
    ''' <param name="Writeline">Includes a new line</param>
    Public Sub TWrite(ByVal Msg As String, Optional ByVal Writeline As Boolean = True)
        Try
            ' This reaches every Trace listener, but XMLDebugLogFileWriter overrides Write and
            ' WriteLine to do nothing, so plain text never lands in the XML files.
            If Writeline Then
                Trace.WriteLine(Msg)
            Else
                Trace.Write(Msg)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Trace Enter
    ''' </summary>
    ''' <param name="Msg">Message to log</param>
    Public Sub TEnter(ByVal Msg As String, Optional ByVal Writeline As Boolean = True)
        Try
            Dim tracer As XMLDebugLogFileWriter
            Dim colTracers = GetTracers()
            For i As Integer = 0 To colTracers.Count - 1
                tracer = colTracers.Item(i)
                tracer.WriteEntry(XMLDebugLogFileWriter.EntryType.Entering, Msg)
            Next
            ' Indenting after the Entering entry keeps that entry at the outer level. Only
            ' listeners that honour Trace's indent level are affected, because the XML entries do
            ' not use it.
            Trace.Indent()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Trace Exit
    ''' </summary>
    ''' <param name="Msg">Message to log</param>
    Public Sub TExit(ByVal Msg As String, Optional ByVal Writeline As Boolean = True)
        Try
            ' Unindenting before the Exiting entry mirrors TEnter, so each TEnter is expected to
            ' be paired with one TExit.
            Trace.Unindent()
            Dim tracer As XMLDebugLogFileWriter
            Dim colTracers = GetTracers()
            For i As Integer = 0 To colTracers.Count - 1
                tracer = colTracers.Item(i)
                tracer.WriteEntry(XMLDebugLogFileWriter.EntryType.Exiting, Msg)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Trace a data dump
    ''' </summary>
    ''' <param name="Data">Data</param>
    ''' <param name="VaribleName">Varible Name</param>
    ''' <param name="Source">Message source</param>
    Public Sub TDataDump(ByVal Data As String, ByVal VaribleName As String, ByVal Source As String)
        Try
            Dim tracer As XMLDebugLogFileWriter
            Dim colTracers = GetTracers()
            For i As Integer = 0 To colTracers.Count - 1
                tracer = colTracers.Item(i)
                ' Only the four-argument WriteEntry writes a VaribleName element inside Data.
                tracer.WriteEntry(XMLDebugLogFileWriter.EntryType.DataDump, Data, VaribleName, Source)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Trace a data dump
    ''' </summary>
    ''' <param name="Data">Data</param>
    ''' <param name="Source">Message source</param>
    Public Sub TDataDump(ByVal Data As String, ByVal Source As String)
        Try
            Dim tracer As XMLDebugLogFileWriter
            Dim colTracers = GetTracers()
            For i As Integer = 0 To colTracers.Count - 1
                tracer = colTracers.Item(i)
                ' Writes a Data element holding a Value and a Source, but no VaribleName.
                tracer.WriteEntry(XMLDebugLogFileWriter.EntryType.DataDump, Data, Source)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Trace a data dump
    ''' </summary>
    ''' <param name="Data">Data</param>
    Public Sub TDataDump(ByVal Data As String)
        Try
            Dim tracer As XMLDebugLogFileWriter
            Dim colTracers = GetTracers()
            For i As Integer = 0 To colTracers.Count - 1
                tracer = colTracers.Item(i)
                ' The two-argument overload writes an empty Source element for DataDump entries.
                tracer.WriteEntry(XMLDebugLogFileWriter.EntryType.DataDump, Data)
            Next
        Catch ex As Exception
        End Try
    End Sub

End Module

Public Class XMLDebugLogFileWriter
    Inherits System.Diagnostics.TraceListener

#Region "Enums"
    ''' <summary>
    ''' Each WriteEntry overload handles only some of these types, and an unhandled type writes
    ''' nothing. For example, Entering sent to the three-argument overload is silently dropped, and
    ''' the four-argument overload accepts DataDump only.
    ''' </summary>
    Public Enum EntryType
        Compleated = 1
        Entering = 2
        Exiting = 3
        Information = 4
        DataDump = 5
    End Enum
#End Region

#Region "Data Varibles"
    ''' <summary>
    ''' Set only by Close. Every write path checks it first, so nothing is written once File has
    ''' been closed and set to Nothing.
    ''' </summary>
    Private FileClosed As Boolean = False

    ''' <summary>
    ''' Keeps the root element open for its whole life, so each entry becomes a child of that root.
    ''' </summary>
    Private File As System.Xml.XmlTextWriter
#End Region

#Region "Write Operations"
    Private Sub WriteTheTime()
        If FileClosed Then Exit Sub
        File.WriteStartElement("Time")
        ' Ticks counts 100-nanosecond intervals since 1 January of year 1. The Date element uses
        ' the current culture's long date format, and each Now call reads the clock separately.
        File.WriteString(Now.Ticks.ToString)
        File.WriteEndElement()
        File.WriteStartElement("Date")
        File.WriteString(Now.Date.ToLongDateString)
        File.WriteEndElement()
    End Sub
    Private Sub WriteMessage(ByVal Message As String)
        If FileClosed Then Exit Sub
        File.WriteStartElement("Message")
        File.WriteString(Message)
        File.WriteEndElement()
    End Sub
    Private Sub WriteDataDump(ByVal Message As String)
        If FileClosed Then Exit Sub
        File.WriteStartElement("Data")
        File.WriteStartElement("Value")
        File.WriteString(Message)
        File.WriteEndElement()
        File.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Writes VaribleName before Value inside Data, so readers expecting the one-argument shape
    ''' must allow the extra child.
    ''' </summary>
    Private Sub WriteDataDump(ByVal Message As String, ByVal VaribleName As String)
        If FileClosed Then Exit Sub
        File.WriteStartElement("Data")
        File.WriteStartElement("VaribleName")
        File.WriteString(VaribleName)
        File.WriteEndElement()
        File.WriteStartElement("Value")
        File.WriteString(Message)
        File.WriteEndElement()
        File.WriteEndElement()
    End Sub
    Private Sub WriteSource(ByVal Source As String)
        If FileClosed Then Exit Sub
        File.WriteStartElement("Source")
        File.WriteString(Source)
        File.WriteEndElement()
    End Sub
#End Region

#Region "Write Entry"
    ''' <summary>
    ''' Any Type other than DataDump is ignored by this overload.
    ''' </summary>
    Public Overloads Sub WriteEntry(ByVal Type As EntryType, ByVal Message As String, ByVal VaribleName As String, ByVal Source As String)
        If FileClosed Then Exit Sub
        Select Case Type
            Case EntryType.DataDump
                File.WriteStartElement("DataDump")
                WriteTheTime()
                WriteSource(Source)
                WriteDataDump(Message, VaribleName)
                File.WriteEndElement()
        End Select
    End Sub

    ''' <summary>
    ''' Entering and Exiting are not handled here; only the two-argument overload writes them.
    ''' </summary>
    Public Overloads Sub WriteEntry(ByVal Type As EntryType, ByVal Message As String, ByVal Source As String)
        If FileClosed Then Exit Sub
        Select Case Type
            Case EntryType.Compleated
                File.WriteStartElement("Compleated")
                WriteTheTime()
                WriteSource(Source)
                WriteMessage(Message)
                File.WriteEndElement()
            Case EntryType.Information
                File.WriteStartElement("Information")
                WriteTheTime()
                WriteSource(Source)
                WriteMessage(Message)
                File.WriteEndElement()
            Case EntryType.DataDump
                File.WriteStartElement("DataDump")
                WriteTheTime()
                WriteSource(Source)
                WriteDataDump(Message)
                File.WriteEndElement()
        End Select
    End Sub

    ''' <summary>
    ''' Compleated, Information and DataDump still get an empty Source element, so they keep the
    ''' same shape as the three-argument entries. Entering and Exiting carry no Source at all.
    ''' </summary>
    Public Overloads Sub WriteEntry(ByVal Type As EntryType, ByVal Message As String)
        If FileClosed Then Exit Sub
        Select Case Type
            Case EntryType.Compleated
                File.WriteStartElement("Compleated")
                WriteTheTime()
                WriteSource(String.Empty)
                WriteMessage(Message)
                File.WriteEndElement()
            Case EntryType.Entering
                File.WriteStartElement("Entering")
                WriteTheTime()
                WriteMessage(Message)
                File.WriteEndElement()
            Case EntryType.Exiting
                File.WriteStartElement("Exiting")
                WriteTheTime()
                WriteMessage(Message)
                File.WriteEndElement()
            Case EntryType.Information
                File.WriteStartElement("Information")
                WriteTheTime()
                WriteSource(String.Empty)
                WriteMessage(Message)
                File.WriteEndElement()
            Case EntryType.DataDump
                File.WriteStartElement("DataDump")
                WriteTheTime()
                WriteSource(String.Empty)
                WriteDataDump(Message)
                File.WriteEndElement()
        End Select
    End Sub
#End Region

#Region "Overrides"
    ''' <summary>
    ''' TraceListener requires these overrides. Returning at once keeps ordinary Trace text out of
    ''' the XML structure.
    ''' </summary>
    Public Overrides Sub Write(ByVal message As String)
        Return
    End Sub
    Public Overrides Sub WriteLine(ByVal message As String)
        Return
    End Sub
#End Region

#Region "Constructors"
    Public Sub New(ByVal Filename As String, ByVal ID As Guid)
        MyBase.New()
        mobjID = ID
        FileClosed = False
        ' With ASCII encoding, any character outside ASCII in a message is written as a question
        ' mark.
        File = New System.Xml.XmlTextWriter(Filename, System.Text.Encoding.ASCII)
        File.Formatting = System.Xml.Formatting.Indented

        ' Passing True writes standalone="yes" in the XML declaration.
        File.WriteStartDocument(True)
        File.WriteStartElement("CALNOTIXDebugLogV1")

    End Sub
    Public Overrides Sub Flush()
        MyBase.Flush()
        ' The base flush runs first, and the guard then skips File, which may already be Nothing
        ' after Close.
        If FileClosed Then Exit Sub
        File.Flush()
    End Sub
    Public Overrides Sub Close()
        MyBase.Close()
        ' The flag is raised before File is released, so any later WriteEntry or Flush call
        ' returns early. XmlTextWriter.Close ends still-open elements, including the root, before
        ' closing the file.
        FileClosed = True
        File.Flush()
        File.Close()
        File = Nothing
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Set only by the constructor and exposed read-only through ID.
    ''' </summary>
    Private mobjID As Guid
    Public ReadOnly Property ID() As Guid
        Get
            Return mobjID
        End Get
    End Property

#End Region

End Class
#End Region
