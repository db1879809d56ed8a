Namespace WebServiceClient
''' <summary>
''' Body of a call to the search service's Search method, sent as JSON. No caller sets a field of
''' it yet, so it holds none.
''' </summary>
Public Class GartaNiaSearchRequest
End Class

''' <summary>
''' The "response" part of the search service's reply, read from JSON. No caller reads a field of
''' it yet, so it holds none.
''' </summary>
Public Class GartaNiaSearchResponse
End Class
End Namespace
