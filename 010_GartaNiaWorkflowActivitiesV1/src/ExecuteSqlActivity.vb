Imports System.Drawing

''' <summary>
''' Runs an SQL query on the server, through a saved connection or a connection string (its data,
''' ExecuteSqlActivityData); the activities it holds are its branches, ExecuteSqlBranchActivity and,
''' for a failed query, ErrorBranchActivity. Written from its callers: 040's monitor glyphs, which
''' pass over it as a container in an activity's path, and 013's migration to the version 2
''' ExecuteSqlActivity, which takes its Data.
''' </summary>
<ToolboxBitmap(GetType(BaseSequenceActivity), "table_sql_run.png")>
Public Class ExecuteSqlActivity
    Inherits AtomicActivity(Of ExecuteSqlActivityData)

End Class
