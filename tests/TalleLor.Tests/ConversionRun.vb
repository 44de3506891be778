Imports System.Globalization
Imports Mono.Data.Sqlite
Imports TalleLor

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A temporary folder standing for both servers, with the source and destination databases made
''' from stubs/SqlServer, and a frmMain whose boxes point at them and at the folder for its log.
''' </summary>
Public Class ConversionRun
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "tallelor-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Form As New frmMain

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ' The scripts come from the test output folder, and this first connection to each database
        ' creates its .db file.
        Execute("source", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "source.sql")))
        Execute("destination", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "destination.sql")))

        Form.txtSrcServer.Text = Folder
        Form.txtSrcDatabase.Text = "source"
        Form.txtDestServer.Text = Folder
        Form.txtDestDatabase.Text = "destination"
        Form.txtLog.Text = Folder
    End Sub

    ''' <summary>
    ''' Each call opens its own connection, and the values bind to the ? marks in order.
    ''' </summary>
    Public Sub Execute(ByVal database As String, ByVal sql As String, ParamArray values() As Object)
        Using con As New SqliteConnection("Data Source=" & Path.Combine(Folder, database & ".db"))
            con.Open()
            Using cmd As SqliteCommand = con.CreateCommand()
                cmd.CommandText = sql
                For Each value As Object In values
                    cmd.Parameters.Add(New SqliteParameter With {.Value = value})
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Each row of the query as its values joined by "|", NULL as an empty string.
    ''' </summary>
    Public Function Rows(ByVal database As String, ByVal sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using con As New SqliteConnection("Data Source=" & Path.Combine(Folder, database & ".db"))
            con.Open()
            Using cmd As SqliteCommand = con.CreateCommand()
                cmd.CommandText = sql
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim values As New List(Of String)
                        For i As Integer = 0 To reader.FieldCount - 1
                            Dim value As Object = reader.GetValue(i)
                            ' A date keeps only its day and NULL becomes an empty string, so a row
                            ' (1, NULL, 2010-01-04 08:00) reads "1||2010-01-04".
                            values.Add(If(TypeOf value Is Date, CDate(value).ToString("yyyy-MM-dd"), System.Convert.ToString(value, CultureInfo.InvariantCulture)))
                        Next
                        result.Add(String.Join("|", values))
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function

    Public Sub AddSetting(ByVal name As String, ByVal xml As String)
        ' The XML is stored as a UTF-8 byte blob.
        Execute("source", "INSERT INTO SETTINGXML (SETTINGNAME, XMLDOCUMENT) VALUES (?, ?)", name, Text.Encoding.UTF8.GetBytes(xml))
    End Sub

    ''' <summary>
    ''' A DOCUMENT row and its DOCUMENTDATA blob, whose fields are (name, type, values...) arrays:
    ''' those named System_... go into the system section, the others into the user section.
    ''' </summary>
    Public Sub AddDocument(ByVal id As Integer, ByVal format As String, ByVal dataTable As String, ParamArray fields()() As String)
        ' Field("System_Title", "string", "A") gives a field element named System_Title, of type
        ' string, with one fieldvalue "A".
        Dim xmlFields = From f In fields Select New XElement("field", New XAttribute("fieldname", f(0)), New XAttribute("fieldtype", f(1)),
                                                         From v In f.Skip(2) Select New XElement("fieldvalue", v))
        ' xmlFields is a lazy query, so each Where builds its own elements and no element is
        ' shared between the two sections.
        Dim xml As New XElement("document",
                                New XElement("system", xmlFields.Where(Function(x) x.@fieldname.StartsWith("System_"))),
                                New XElement("user", xmlFields.Where(Function(x) Not x.@fieldname.StartsWith("System_"))))

        ' The values bind by column position, so DOCUMENT's columns must be in this order.
        Execute("source", "INSERT INTO DOCUMENT VALUES (?, ?, 'Document', 'clerk', '2010-01-04 08:00:00', 'clerk', '2010-01-06 10:00:00')", id, format)
        ' The table name is joined into the SQL, and that table takes exactly the id and the blob.
        Execute("source", "INSERT INTO " & dataTable & " VALUES (?, ?)", id, Text.Encoding.UTF8.GetBytes(xml.ToString()))
    End Sub

    Public Function Field(ByVal name As String, ByVal type As String, ParamArray values() As String) As String()
        Return {name, type}.Concat(values).ToArray()
    End Function

    ''' <summary>
    ''' Ticks the given steps, runs Convert as the Convert button does and closes its closing "Done"
    ''' message box.
    ''' </summary>
    Public Sub Convert(ParamArray steps() As CheckBox)
        For Each box As CheckBox In steps
            box.Checked = True
        Next

        ' The timer keeps ticking while the message box runs its modal loop, so Form.Convert
        ' returns once the box is closed.
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        ' The list is copied first, because closing a form changes
                                        ' OpenForms during the loop.
                                        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                                            If open IsNot Form Then open.Close()
                                        Next
                                    End Sub
            closer.Start()
            Form.Convert()
        End Using

        ' The steps are unticked so that a later Convert in the same run performs only its own
        ' steps.
        For Each box As CheckBox In steps
            box.Checked = False
        Next
    End Sub

    Public ReadOnly Property Log As String
        Get
            ' log.txt is read from Folder, where txtLog points.
            Return File.ReadAllText(Path.Combine(Folder, "log.txt"))
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        ' Form is disposed first, then the folder and both databases are deleted recursively.
        Directory.Delete(Folder, True)
    End Sub

End Class
