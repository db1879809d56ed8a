' A digital post folder that groups items by age: today, yesterday, this week, this month, this
' year or older. Create sets the bucket, which decides the label key that NodeName returns and so
' the displayed Name looked up from that key. Every bucket uses the DigitalPost icon.
Namespace Model.Nodes
    Public Class DigitalPostNode
        Inherits NodeBase

        Public Enum DigitalPostTypeEnum As Integer
            Today = 1
            Yesterday = 2
            ThisWeek = 3
            ThisMonth = 4
            ThisYear = 5
            Older = 6
        End Enum

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.DigitalPostFolder
        End Sub

        ''' <summary>
        ''' Each bucket is built as a collapsed node with no children, with IsOverrideExpanded set
        ''' alongside Expanded = False.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal digitalPostType As DigitalPostTypeEnum) As DigitalPostNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim node As New DigitalPostNode(provider)
            node.HasChildren = False
            node.IsOverrideExpanded = True
            node.Expanded = False
            node.DigitalPostType = digitalPostType

            Return node
        End Function

        Private _DigitalPostType As DigitalPostTypeEnum
        Public Property DigitalPostType() As DigitalPostTypeEnum
            Get
                Return _DigitalPostType
            End Get
            Set(ByVal value As DigitalPostTypeEnum)
                _DigitalPostType = value
            End Set
        End Property

        Public Overrides Property Name() As String
            Get
                Return Label.GetLabel(Me.NodeName)
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public ReadOnly Property NodeName() As String
            Get
                Select Case Me.DigitalPostType
                    Case DigitalPostTypeEnum.Today
                        Return "@recyclebin_today"

                    Case DigitalPostTypeEnum.Yesterday
                        Return "@recyclebin_yesterday"

                    Case DigitalPostTypeEnum.ThisWeek
                        Return "@recyclebin_thisweek"

                    Case DigitalPostTypeEnum.ThisMonth
                        Return "@recyclebin_thismonth"


                    Case DigitalPostTypeEnum.ThisYear
                        Return "@recyclebin_thisyear"

                    Case DigitalPostTypeEnum.Older
                        Return "@report_older"

                End Select

                ' Reached only for a value outside 1 to 6, such as the default 0 when
                ' DigitalPostType was never set; Name then looks up a Nothing key.
                Return Nothing
            End Get
        End Property


        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                Return Enums.Images.DigitalPost
            End Get
        End Property
    End Class
End Namespace
