' Sends linked picture operations to the server through the web service provider: deletes, full
' and thumbnail loads, saves, and queries for changed ids. Pictures are addressed by a TableId
' plus record id pair. They travel as XML strings on save and come back as XML elements on load.
' The two id queries also hand a date back through a ByRef parameter, which the caller reads after
' the call.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Webservice
	Public Class LinkedPicture
		Inherits Model.Providers.LinkedPicture


#Region "Constructor"
		Public Sub New(ByVal provider As Providers.Webservice.Provider)
			MyBase.New(provider)
		End Sub
#End Region
#Region "Private Properties"
		Public ReadOnly Property WebServiceProvider As Providers.Webservice.Provider
			Get
				' The constructor only accepts a Webservice.Provider, and this cast relies on
				' Provider still holding that type; any other type throws InvalidCastException.
				Return DirectCast(Me.Provider, Providers.Webservice.Provider)
			End Get
		End Property
#End Region

#Region "Public Method"

		Public Overrides Sub DeleteByRecordId(tableId As TableId, recordId As Integer)
			Dim request As New Model.Providers.WebService.Provider.Request

            ' The same tableId and recordId pair keys the delete and both loads, and the enum is
            ' added as is rather than converted to Integer.
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("recordId", recordId)

			WebServiceProvider.Execute(Job.DeleteLinkedPictureByRecordId, request)
		End Sub

		Public Overrides Function LoadByRecordId(tableId As TableId, recordId As Integer) As Model.LinkedPicture

            Dim request As New Model.Providers.WebService.Provider.Request

            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("recordId", recordId)

            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadLinkedPictureByRecordId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' A null result means the server sent no picture for that record, and it is
                ' returned as Nothing.
                Return Model.LinkedPicture.FromXml(Provider, response.ToXmlElement)
            End If

        End Function

        Public Overrides Function LoadThumbByRecordId(tableId As TableId, recordId As Integer) As Model.LinkedPicture
            Dim request As New Model.Providers.WebService.Provider.Request

            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("recordId", recordId)

            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadThumbLinkedPictureByRecordId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Parsing is identical to LoadByRecordId; only the Job value differs, so the
                ' server decides what the returned object holds.
                Return Model.LinkedPicture.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        Public Overrides Function Save(linkedPicture As Model.LinkedPicture) As Integer
            Dim request As New Model.Providers.WebService.Provider.Request

            request.Parameters.Add("linkedPicture", linkedPicture.ToXmlString)

            Dim response As Model.Providers.WebService.Provider.Response =
                WebServiceProvider.Execute(Job.SaveLinkedPicture, request)

            If response.ServerReturnedNull Then
                Return 0
            Else
                ' The new id comes back as text, e.g. "17" gives 17; a null result gives 0.
                Return CInt(response.ToString)
            End If
        End Function

        Public Overrides Function SaveThumb(linkedPicture As Model.LinkedPicture) As Integer
            ' A freshly created picture receives only the id, thumb area and thumb picture. Any
            ' other property of the argument is therefore left out of the XML sent.
            Dim thumbtosave = Model.LinkedPicture.Create(Me.Provider)
            thumbtosave.LinkedPictureId = linkedPicture.LinkedPictureId
            thumbtosave.ThumbArea = linkedPicture.ThumbArea
            thumbtosave.ThumbPicture = linkedPicture.ThumbPicture

            Dim request As New Model.Providers.WebService.Provider.Request

            request.Parameters.Add("linkedPicture", thumbtosave.ToXmlString)

            Dim response As Model.Providers.WebService.Provider.Response =
                WebServiceProvider.Execute(Job.SaveThumbLinkedPicture, request)

            If response.ServerReturnedNull Then
                Return 0
            Else
                Return CInt(response.ToString)
            End If
        End Function

        Public Overrides Function GetUpdatedIds(lastUpdatedUtc As DateTime, ByRef currentDateUtc As Date) As Integer()
            Dim request As New Providers.WebService.Provider.Request

            request.Parameters.Add("lastUpdated", lastUpdatedUtc)

            Dim response As Model.Providers.WebService.Provider.Response =
                WebServiceProvider.Execute(Job.GetUpdatedLinkedPictureIds, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The response has two parts split on ";": comma-separated ids, then a DateTime in
                ' ToBinary form. For "3,,7;<number>" the ids become {3, 7}, because empty entries
                ' are dropped. A response with no ";" makes ids(1) throw IndexOutOfRangeException.
                Dim ids = response.ToString.Split(";".ToCharArray)
                Dim contactIds = ids(0).Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)

				' Any id that is not a valid integer makes System.Convert.ToInt32 throw, and the
				' exception is not caught here.
				Dim integerIds() As Integer = contactIds.Select(Function(s) System.Convert.ToInt32(s)).ToArray
				' currentDateUtc is set only on a non-null response; on a null one the caller's
				' value is left unchanged and Nothing is returned.
				currentDateUtc = DateTime.FromBinary(System.Convert.ToInt64(ids(1)))
				Return integerIds
			End If
        End Function

#Region "GetListOfUserIdWithLinkedPicture"
        Public Overrides Function GetListOfUserIdWithLinkedPicture(ByRef mAXLastEdited As DateTime) As Integer()
            Dim request As New Model.Providers.WebService.Provider.Request
            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.GetListOfUserIdWithLinkedPicture, request)
            If response.ServerReturnedNull Then
                ' On a null response the ByRef date is reset to MIN_DATE_2DIGIT_YEAR before
                ' returning Nothing.
                mAXLastEdited = Fundamentals.General.MIN_DATE_2DIGIT_YEAR
                Return Nothing
            End If
            Dim resp As Model.Providers.WebService.Provider.Response = Nothing
            Dim ModifiedBy As String = String.Empty
            ' resp and ModifiedBy are read after this call, so it is what splits the one response
            ' string into the id list text and the date text.
            Fundamentals.Functions.String.SplitFromResponce(WebServiceProvider, response.ToString, resp, ModifiedBy)

            ' ids
            Dim ids() As Integer = Nothing
            If resp IsNot Nothing AndAlso Not String.IsNullOrEmpty(resp.ToString()) Then
                Try
                    ' Conversion errors are swallowed. For "4,x", Convert throws on "x" before
                    ' ToArray finishes, so ids stays Nothing rather than holding a partial array.
                    Dim idsString() As String = resp.ToString.Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    ' convert
                    ids = idsString.Select(Function(s) System.Convert.ToInt32(s)).ToArray()
                Catch ex As Exception
                End Try
            End If
            ' maxlastedited
            If Not String.IsNullOrEmpty(ModifiedBy) Then
                ' If ModifiedBy is empty, mAXLastEdited keeps the caller's value; only unparsable
                ' text resets it to MIN_DATE_2DIGIT_YEAR.
                If Not DateTime.TryParse(ModifiedBy, mAXLastEdited) Then
                    mAXLastEdited = Fundamentals.General.MIN_DATE_2DIGIT_YEAR
                End If
            End If

            ' Nothing means either no ids or a failed conversion; the caller cannot tell the two
            ' apart.
            Return ids
        End Function
#End Region

#End Region

	End Class
End Namespace
