' Stand-ins for the host framework's FlexFlow namespace: the task settings read from a task XML file,
' the context objects and packages, the host's managers, and the builders whose XML the procedure
' receives. StoredProcBuilder runs the procedure in PostgreSQL through Npgsql.
Imports Npgsql

Namespace FlexFlow
    ''' <summary>
    ''' The task configuration, read from a task XML file: a plain setting is an element holding its
    ''' value, a collection holds one Setting element a key, in order:
    ''' &lt;Task&gt;&lt;SPNAME&gt;udp_record&lt;/SPNAME&gt;&lt;SCANSEQUENCE&gt;&lt;Setting Key="1"&gt;Serial&lt;/Setting&gt;...
    ''' </summary>
    Public Class Task
        Private ReadOnly m_Xml As XElement

        Public Sub New(fileName As String)
            m_Xml = XElement.Load(fileName)
        End Sub

        Public Function GetSetting(name As String) As String
            Return CStr(m_Xml.Element(name))
        End Function

        Public Function GetSettingCollection(name As String) As SettingsCollection
            Dim settings As New SettingsCollection
            For Each element In m_Xml.Elements(name).Elements("Setting")
                settings.Add(New SettingsCollection.Setting With {.Key = element.@Key, .Value = element.Value})
            Next
            Return settings
        End Function
    End Class

    Public Class SettingsCollection
        Inherits List(Of Setting)

        Default Public Overloads ReadOnly Property Item(key As String) As Setting
            Get
                Return Find(Function(setting) setting.Key = key)
            End Get
        End Property

        Public Class Setting
            Public Property Key As String
            Public Property Value As String
        End Class
    End Class

    ''' <summary>A context object that the host hands the subform (unit, part, station...).</summary>
    Public Class ContextObject
        Public Sub New(kind As String, id As String)
            Me.Kind = kind
            Me.ID = id
        End Sub

        Public ReadOnly Property Kind As String
        Public ReadOnly Property ID As String

        ''' <summary>The XML that the procedure receives.</summary>
        Public Overrides Function ToString() As String
            Return New XElement(Kind, New XAttribute("ID", ID)).ToString()
        End Function
    End Class

    Public Class ProductionOrder
        Inherits ContextObject

        Public Sub New(id As String, part As ContextObject)
            MyBase.New("ProductionOrder", id)
            Me.Part = part
        End Sub

        Public ReadOnly Property Part As ContextObject
    End Class

    ''' <summary>Package IDs.</summary>
    Public Class PackageCollection
        Inherits List(Of String)

        Public Overrides Function ToString() As String
            Return <Packages><%= From id In Me Select <Package ID=<%= id %>/> %></Packages>.ToString(SaveOptions.DisableFormatting)
        End Function
    End Class

    Public Class UtilityMgr
        Private Shared ReadOnly m_CustomData As New Hashtable

        ''' <summary>Custom data that the host stores by key.</summary>
        Public Shared Sub SetCustomData(key As String, value As Object)
            m_CustomData(key) = value
        End Sub

        Public Shared Function GetCustomData(key As String) As Object
            Return m_CustomData(key)
        End Function
    End Class

    Public Class StationMgr
        Public Shared Property CurrentStation As ContextObject
    End Class

    Public Class EmployeeMgr
        ''' <summary>The signed-in employee's ID; the host sets it at sign-in.</summary>
        Public Shared Property CurrentEmployee As String
    End Class

    Public Class TraceabilityBuilder
        Private ReadOnly m_Xml As XElement = <Traceability/>

        Public Sub AddTraceInfo(code As String, id As String)
            m_Xml.Add(<Trace Code=<%= code %> ID=<%= id %>/>)
        End Sub

        Public Function GetTraceInfoCount() As Integer
            Return m_Xml.Elements().Count()
        End Function

        Public Overrides Function ToString() As String
            Return m_Xml.ToString(SaveOptions.DisableFormatting)
        End Function
    End Class

    Public Class XMLDetailBuilder
        Private ReadOnly m_Xml As XElement = <ExtraData/>

        Public Sub Add(name As String, value As String)
            m_Xml.Add(<Detail Name=<%= name %> Value=<%= value %>/>)
        End Sub

        Public Overrides Function ToString() As String
            Return m_Xml.ToString(SaveOptions.DisableFormatting)
        End Function
    End Class

    ''' <summary>
    ''' Runs the named procedure, a PostgreSQL function, with its parameters passed by name. The
    ''' connection string is read from UDP_CONNECTION.
    ''' </summary>
    Public Class StoredProcBuilder
        Private ReadOnly m_Parameters As New List(Of NpgsqlParameter)

        Public Shared ReadOnly Property ConnectionString As String =
            If(Environment.GetEnvironmentVariable("UDP_CONNECTION"), "Host=localhost;Username=udp;Password=udp;Database=udp")

        Public Property StoredProcName As String
        Public ReadOnly Property ReturnDataSet As New DataSet
        Public ReadOnly Property ReturnValue As Object

        ''' <summary>Builders and context objects are passed as their XML, Nothing as NULL.</summary>
        Public Sub AddParameter(name As String, value As Object)
            Dim text As Object = If(value Is Nothing, DBNull.Value, value.ToString())
            m_Parameters.Add(New NpgsqlParameter(name.TrimStart("@"c), NpgsqlTypes.NpgsqlDbType.Text) With {.Value = text})
        End Sub

        Public Sub Execute()
            Dim arguments = From parameter In m_Parameters Select parameter.ParameterName & " => @" & parameter.ParameterName
            Using connection As New NpgsqlConnection(ConnectionString)
                Dim command As New NpgsqlCommand("SELECT " & StoredProcName & "(" & String.Join(", ", arguments) & ")", connection)
                command.Parameters.AddRange(m_Parameters.ToArray())
                Call New NpgsqlDataAdapter(command).Fill(ReturnDataSet)
            End Using
            _ReturnValue = ReturnDataSet.Tables(0).Rows(0)(0)
        End Sub
    End Class
End Namespace
