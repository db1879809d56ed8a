' Holds one performance-test entry: its kind, iteration count, measured duration and current run
' status. Only the kind, count and duration end up in saved XML, because the status and display
' properties are marked XmlIgnore. The three read-only display properties each turn ItemTestType
' into an image, a title or a description through a Select Case. Unknown, and any integer outside
' the enum, falls back to no image or an empty string.
Imports System.Xml.Serialization
Imports GartaNia.Fundamentals

Namespace UserInterface.Forms.PerfomanceTest
    Public Class PerfomanceTestItem
        Enum TestType
            Unknown = 0
            PaintManyButtons = 1
            CreateDBRecords = 2
            ReadDBRecords = 3
            EasyWSCall = 4
            HeavyWSCall = 5
            RunQuery = 6
            Total = 7
        End Enum
        ''' <summary>
        ''' No explicit values are given, so NotStartedYet is 0 and is also the default of an
        ''' uninitialized field.
        ''' </summary>
        Enum StatusExecute
            NotStartedYet '- not started yet
            WaiteExecute '- waiting the start
            Run '- run
            Canceled '- canceled by user
            ErrorExecute '- error execute
            Completed '- completed successfully
            NotCheckedConnectionString '- not checked connection string
        End Enum
        Public Property ItemTestType As TestType
        Public Property CountOfIterations As Integer
        ''' <summary>
        ''' Nullable, so "no measurement yet" (Nothing) stays distinct from a real duration of 0.
        ''' </summary>
        Public Property Duration As Integer?
        ''' <summary>
        ''' Left out of XML, so an item read back through the parameterless constructor starts again
        ''' as NotStartedYet from the initializer.
        ''' </summary>
        <XmlIgnore>
        Public Property CurrentStatusExecute As StatusExecute = StatusExecute.NotStartedYet

        <XmlIgnore>
        Friend ReadOnly Property ItemImage As Enums.Images
            Get
                ' Case Else catches values cast from integers that match no TestType member.
                Select Case ItemTestType
                    Case TestType.Unknown : Return Enums.Images.none
                    Case TestType.PaintManyButtons : Return Enums.Images.ButtonMany
                    Case TestType.CreateDBRecords : Return Enums.Images.create_new_records
                    Case TestType.ReadDBRecords : Return Enums.Images.ContentLarge
                    Case TestType.EasyWSCall : Return Enums.Images.ws_call
                    Case TestType.HeavyWSCall : Return Enums.Images.ws_heavy
                    Case TestType.RunQuery : Return Enums.Images.DocumentsOnline
                    Case TestType.Total : Return Enums.Images.Days
                    Case Else : Return Enums.Images.none
                End Select
            End Get
        End Property

        <XmlIgnore>
        Friend ReadOnly Property TestTypeName As String
            Get
                Select Case ItemTestType
                    Case TestType.Unknown : Return String.Empty
                    Case TestType.PaintManyButtons : Return "Paint many buttons"
                    Case TestType.CreateDBRecords : Return "Create DataBase records"
                    Case TestType.ReadDBRecords : Return "Read DataBase records"
                    Case TestType.EasyWSCall : Return "Get empty data from WS"
                    Case TestType.HeavyWSCall : Return "Get long text from WS"
                    Case TestType.RunQuery : Return "Run query"
                    Case TestType.Total : Return "Total"
                    Case Else : Return String.Empty
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Fixed text per kind; it never reads CountOfIterations, so the numbers shown may differ
        ''' from the stored count.
        ''' </summary>
        <XmlIgnore>
        Friend ReadOnly Property TestDescription As String
            Get
                Select Case ItemTestType
                    Case TestType.Unknown : Return String.Empty
                    ' The braces wrap integer literals, so the output is constant text such as
                    ' "Add to form 300 buttons".
                    Case TestType.PaintManyButtons : Return $"Add to form {300} buttons"
                    Case TestType.CreateDBRecords : Return $"Create {10000} new records in tblPerfomanceTest"
                    Case TestType.ReadDBRecords : Return "Read all records from tblPerfomanceTest"
                    Case TestType.EasyWSCall : Return $"Get empty data from WebServer {500} times"
                    Case TestType.HeavyWSCall : Return $"Get long text {10000} symbols from WebServer {200} times"
                    ' The doubled quotes produce literal quote marks around the SQL text in the
                    ' result.
                    Case TestType.RunQuery : Return $"Run query ""SELECT TOP {1000} * FROM gartania.tblDocument"" "
                    Case TestType.Total : Return "Total duration execution all tests"
                    Case Else : Return String.Empty
                End Select
            End Get
        End Property
    End Class
End Namespace
