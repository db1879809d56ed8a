Imports GartaNia.Fundamentals.Model

''' <summary>
''' Unpublishes a document from an TelleRa site. The base class writes this site type and
''' action into the data before it is serialized and sent to the server.
''' </summary>
<System.Workflow.ComponentModel.Compiler.ActivityValidator(GetType(GartaniaActivityValidator))>
<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "ExternalUnpublish_16x16.png")>
Public Class ExternalUnpublishFromTelleRaActivity
    Inherits ExternalPublishActivityBase

    Public Overrides ReadOnly Property ExternalPublishSiteType As ExternalPublish.ExternalPublishSiteType
        Get
            Return GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSiteType.TelleRaPortalServer
        End Get
    End Property

    Public Overrides ReadOnly Property ExternalPublishActionType As ExternalPublishActivityData.ExternalPublishActionType
        Get
            Return ExternalPublishActivityData.ExternalPublishActionType.Unpublish
        End Get
    End Property
End Class
