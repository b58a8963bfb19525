' Stand-in for System.Management: plays the broker's WMI service. Each host is a file <host>.log in
' the folder named by WMI_HOSTS: the first line is "username<TAB>password", each further line is one
' Win32_NTLogEvent, "Logfile<TAB>SourceName<TAB>TimeWritten<TAB>Message".

Public Class ConnectionOptions
    Public Property Username As String
    Public Property Password As String
End Class

Public Class ManagementScope

    Private ReadOnly path As String
    Private ReadOnly options As ConnectionOptions
    Friend Events As List(Of ManagementObject)

    Public Sub New(ByVal path As String, ByVal options As ConnectionOptions)
        Me.path = path
        Me.options = options
    End Sub

    ''' <summary>
    ''' Reads the host named in \\host\root\cimv2; throws when there is no such host or the
    ''' credentials are not the ones it accepts.
    ''' </summary>
    Public Sub Connect()
        Dim host As String = path.TrimStart("\"c).Split("\"c)(0)
        Dim lines() As String = File.ReadAllLines(IO.Path.Combine(Environment.GetEnvironmentVariable("WMI_HOSTS"), host & ".log"))
        Dim account() As String = lines(0).Split(ControlChars.Tab)
        If account(0) <> options.Username OrElse account(1) <> options.Password Then
            Throw New UnauthorizedAccessException("Access is denied.")
        End If

        Events = New List(Of ManagementObject)
        For Each line As String In lines.Skip(1).Where(Function(l) l.Trim() <> "")
            Dim fields() As String = line.Split(New Char() {ControlChars.Tab}, 4)
            Dim obj As New ManagementObject
            obj.Properties("Logfile") = fields(0)
            obj.Properties("SourceName") = fields(1)
            obj.Properties("TimeWritten") = fields(2)
            obj.Properties("Message") = fields(3)
            Events.Add(obj)
        Next
    End Sub
End Class

Public Class ObjectQuery

    Friend ReadOnly QueryString As String

    Public Sub New(ByVal query As String)
        QueryString = query
    End Sub
End Class

Public Class ManagementObject

    Friend ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            ' A property name the object lacks throws KeyNotFoundException here, whereas
            ' System.Management throws a ManagementException.
            Return Properties(propertyName)
        End Get
    End Property
End Class

''' <summary>
''' Evaluates "select * from Win32_NTLogEvent where ..." over the scope's events: and, or,
''' parentheses, and a property compared with a quoted string by =, &lt;&gt;, &lt;, &gt;, &lt;=, &gt;= or like.
''' </summary>
Public Class ManagementObjectSearcher

    Private ReadOnly scope As ManagementScope
    Private ReadOnly query As ObjectQuery
    Private tokens As List(Of String)
    Private position As Integer

    Public Sub New(ByVal scope As ManagementScope, ByVal query As ObjectQuery)
        Me.scope = scope
        Me.query = query
    End Sub

    ''' <summary>
    ''' Returns a List(Of ManagementObject), whereas System.Management returns a
    ''' ManagementObjectCollection. It accepts only select * from Win32_NTLogEvent with a where
    ''' clause, whereas WMI takes other classes and query forms.
    ''' </summary>
    Public Function [Get]() As List(Of ManagementObject)
        Dim statement As Match = Regex.Match(query.QueryString, "^\s*select\s+\*\s+from\s+Win32_NTLogEvent\s+where\s(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not statement.Success Then Throw New ArgumentException("Invalid query: " & query.QueryString)
        Dim condition As String = statement.Groups(1).Value.TrimEnd()
        Dim parts As List(Of Match) = Regex.Matches(condition, "\G\s*('[^']*'|<>|<=|>=|[=<>()]|\w+)").Cast(Of Match).ToList()
        If parts.Sum(Function(m) m.Length) <> condition.Length Then Throw New ArgumentException("Invalid query: " & query.QueryString)
        tokens = parts.Select(Function(m) m.Groups(1).Value).ToList()

        Dim result As New List(Of ManagementObject)
        ' Events stays Nothing until Connect has run, so a scope that was never connected fails
        ' here with NullReferenceException. The System.Management searcher connects such a scope
        ' itself.
        For Each obj As ManagementObject In scope.Events
            position = 0
            Dim matches As Boolean = OrCondition(obj)
            If position <> tokens.Count Then Throw New ArgumentException("Invalid query: " & query.QueryString)
            If matches Then result.Add(obj)
        Next
        Return result
    End Function

    Private Function OrCondition(ByVal obj As ManagementObject) As Boolean
        Dim result As Boolean = AndCondition(obj)
        While NextIs("or")
            result = AndCondition(obj) Or result
        End While
        Return result
    End Function

    Private Function AndCondition(ByVal obj As ManagementObject) As Boolean
        Dim result As Boolean = Comparison(obj)
        While NextIs("and")
            result = Comparison(obj) And result
        End While
        Return result
    End Function

    Private Function Comparison(ByVal obj As ManagementObject) As Boolean
        If NextIs("(") Then
            Dim result As Boolean = OrCondition(obj)
            If Not NextIs(")") Then Throw New ArgumentException("Invalid query: ) expected")
            Return result
        End If

        Dim value As String = Convert.ToString(obj(Take()))
        Dim op As String = Take().ToLowerInvariant()
        Dim text As String = Take()
        If Not text.StartsWith("'") Then Throw New ArgumentException("Invalid query: string expected")
        text = text.Substring(1, text.Length - 2)

        If op = "like" Then
            Return Regex.IsMatch(value, "^" & Regex.Escape(text).Replace("%", ".*").Replace("_", ".") & "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        End If
        Dim order As Integer = String.Compare(value, text, StringComparison.OrdinalIgnoreCase)
        Select Case op
            Case "=" : Return order = 0
            Case "<>" : Return order <> 0
            Case "<" : Return order < 0
            Case ">" : Return order > 0
            Case "<=" : Return order <= 0
            Case ">=" : Return order >= 0
        End Select
        Throw New ArgumentException("Invalid query: unknown operator " & op)
    End Function

    Private Function NextIs(ByVal token As String) As Boolean
        If position < tokens.Count AndAlso String.Equals(tokens(position), token, StringComparison.OrdinalIgnoreCase) Then
            position += 1
            Return True
        End If
        Return False
    End Function

    Private Function Take() As String
        If position >= tokens.Count Then Throw New ArgumentException("Invalid query: unexpected end")
        position += 1
        Return tokens(position - 1)
    End Function
End Class
