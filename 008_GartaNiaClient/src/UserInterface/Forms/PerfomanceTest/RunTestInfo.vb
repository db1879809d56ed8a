' Describes one performance test entry: its test type, a localized caption and icon derived from
' that type, and mutable run state. The type is fixed by the constructor, so TestTypeName and
' ImageOfTest always map the same type to the same label key and icon. Neither derived property is
' cached; each read runs its Select Case again and calls Label.GetLabel or Images.GetBitmap
' afresh. The remaining properties are plain settable values that start at zero, false or their
' enum defaults until other code assigns them.
Imports GartaNia.Client.PerfomanceTest
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.PerfomanceTest

Namespace UserInterface.Forms.PerfomanceTest
    Public Class RunTestInfo
        ''' <summary>
        ''' Writes the backing field of the read-only TestType directly, because a read-only auto
        ''' property can only be set in the constructor or its initializer.
        ''' </summary>
        Public Sub New(testType As PerfomanceTestResult.TestType)
            _TestType = testType
        End Sub

        ''' <summary>
        ''' The None initializer runs before the constructor body, so it is always replaced by the
        ''' constructor argument.
        ''' </summary>
        Public ReadOnly Property TestType As PerfomanceTestResult.TestType = PerfomanceTestResult.TestType.None

        Private _TestTypeName As String = String.Empty

        ''' <summary>
        ''' Maps the test type to a label key and returns Label.GetLabel's text. None yields an
        ''' empty string, but any value without a Case falls through to Nothing, so callers may see
        ''' either.
        ''' </summary>
        Public ReadOnly Property TestTypeName As String
            Get
                Select Case TestType
                    Case PerfomanceTestResult.TestType.None
                        Return String.Empty
                    Case PerfomanceTestResult.TestType.InsertXRowsIntoDB
                        ' The row count is only a caption argument here. With "N0", 20000 formats
                        ' as "20,000" under an English culture, with no decimals and a
                        ' culture-dependent group separator.
                        Dim CountRows As Integer = 20000
                        Return Label.GetLabel("@General_InsertXRowsIntoDB", ({CountRows.ToString("N0")}))

                    Case PerfomanceTestResult.TestType.SelectQueryDB
                        Return Label.GetLabel("@General_TestSelectQueryOnDB")
                    Case PerfomanceTestResult.TestType.ReadingDataFromDB
                        Return Label.GetLabel("@General_TestReadingDataFromDB")

                    Case PerfomanceTestResult.TestType.AddressBook
                        Return Label.GetLabel("@General_SearchInAB")

                    Case PerfomanceTestResult.TestType.OutlookAddin
                        Return Label.GetLabel("@General_TestOutlookAddinMethods")
                    Case PerfomanceTestResult.TestType.SmallWebServiceCall
                        Return Label.GetLabel("@General_TestSmallWebServiceCall")
                    Case PerfomanceTestResult.TestType.BigWebServiceCall
                        Return Label.GetLabel("@General_TestHeavyWebServiceCall")
                    Case PerfomanceTestResult.TestType.PingWebServer
                        Return Label.GetLabel("@General_PingWebServer")
                    Case PerfomanceTestResult.TestType.SmallDocument
                        Return Label.GetLabel("@General_TestSmallDocumentCreation")
                    Case PerfomanceTestResult.TestType.BigDocument
                        Return Label.GetLabel("@General_TestBigDocumentCreation")
                    Case PerfomanceTestResult.TestType.CopyNetworkSendFiles
                        Return Label.GetLabel("@General_CopyFilesFromClientToHD")
                    Case PerfomanceTestResult.TestType.CopyNetworkGetFiles
                        Return Label.GetLabel("@General_CopyFilesFromHDToClient")

                    Case PerfomanceTestResult.TestType.DocumentStorageSend
                        Return Label.GetLabel("@General_CopyFilesFromHDToDocumentStorage")
                    Case PerfomanceTestResult.TestType.DocumentStorageGet
                        Return Label.GetLabel("@General_CopyFilesFromDocumentStorageToHD")
                End Select
                ' Reached only for a type value not matched by any Case above.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Starts at zero; nothing in this class changes it.
        ''' </summary>
        Public Property CountAtomIterations As Integer = 0
        Public Property IsSelectedToRun As Boolean

        ''' <summary>
        ''' Has no initializer but still starts at zero, the Integer default, like the duration
        ''' fields below.
        ''' </summary>
        Public Property PreviouseTestsAvgDuration As Integer
        Public Property PreviouseTestsCountRuns As Integer = 0


        Public Property CurrentRunDuration As Integer
        Public Property LastPreviouseDuration As Integer = 0

        ''' <summary>
        ''' Picks an icon by test type at the default resolution. None has no Case, so it returns
        ''' Nothing rather than an empty image.
        ''' </summary>
        Public ReadOnly Property ImageOfTest As Bitmap
            Get
                Select Case Me.TestType
                    Case PerfomanceTestResult.TestType.InsertXRowsIntoDB
                        Return Images.GetBitmap(Enums.Images.IconDB_48, Enums.ImageResolution.Default)
                    ' Both query-style database tests share the SQL icon, unlike the insert test,
                    ' which uses the database icon.
                    Case PerfomanceTestResult.TestType.SelectQueryDB, PerfomanceTestResult.TestType.ReadingDataFromDB
                        Return Images.GetBitmap(Enums.Images.SQL, Enums.ImageResolution.Default)
                    Case PerfomanceTestResult.TestType.AddressBook
                        Return Images.GetBitmap(Enums.Images.AddressBook, Enums.ImageResolution.Default)
                    Case PerfomanceTestResult.TestType.OutlookAddin
                        Return Images.GetBitmap(Enums.Images.Outlook, Enums.ImageResolution.Default)
                    Case PerfomanceTestResult.TestType.SmallWebServiceCall
                        Return Images.GetBitmap(Enums.Images.SmallXMl, Enums.ImageResolution.Default)
                    Case PerfomanceTestResult.TestType.BigWebServiceCall
                        Return Images.GetBitmap(Enums.Images.BigXML, Enums.ImageResolution.Default)
                    Case PerfomanceTestResult.TestType.PingWebServer
                        Return Images.GetBitmap(Enums.Images.PingServer, Enums.ImageResolution.Default)
                    Case PerfomanceTestResult.TestType.SmallDocument
                        ' Small documents share the Document icon with big documents. The four
                        ' file-copy tests use the Move icon.
                        Return Images.GetBitmap(Enums.Images.Document, Enums.ImageResolution.Default)
                    Case PerfomanceTestResult.TestType.BigDocument
                        Return Images.GetBitmap(Enums.Images.Document, Enums.ImageResolution.Default)
                    Case PerfomanceTestResult.TestType.CopyNetworkSendFiles
                        Return Images.GetBitmap(Enums.Images.Move, Enums.ImageResolution.Default)
                    Case PerfomanceTestResult.TestType.CopyNetworkGetFiles
                        Return Images.GetBitmap(Enums.Images.Move, Enums.ImageResolution.Default)
                    Case PerfomanceTestResult.TestType.DocumentStorageSend
                        Return Images.GetBitmap(Enums.Images.Move, Enums.ImageResolution.Default)
                    Case PerfomanceTestResult.TestType.DocumentStorageGet
                        Return Images.GetBitmap(Enums.Images.Move, Enums.ImageResolution.Default)
                End Select
                ' Reached for None and for any type not listed, so consumers displaying the image
                ' must allow Nothing.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' A new entry begins in WaitToRun, and its result type starts at None.
        ''' </summary>
        Public Property CurrentStatusOfRun As StatusOfRun = StatusOfRun.WaitToRun
        Public Property TestResultType As PerfomanceTestResult.TypeTestResult = PerfomanceTestResult.TypeTestResult.None
        ''' <summary>
        ''' Starts at zero and is only changed by whoever assigns it; this class does not bound it
        ''' to a range.
        ''' </summary>
        Public Property PersentOfComplete As Integer = 0
    End Class
End Namespace
