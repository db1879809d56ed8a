Imports GartaNia.Fundamentals.Model

''' <summary>
''' Publishes a document to an TelleRa site. The base class writes this site type and action
''' into the data before it is serialized and sent to the server.
''' </summary>
<System.Workflow.ComponentModel.Compiler.ActivityValidator(GetType(GartaniaActivityValidator))>
<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "ExternalPublish_16x16.png")>
Public Class ExternalPublishToTelleRaActivity
    Inherits ExternalPublishActivityBase

    Public Overrides ReadOnly Property ExternalPublishSiteType As ExternalPublish.ExternalPublishSiteType
        Get
            Return GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSiteType.TelleRaPortalServer
        End Get
    End Property

    Public Overrides ReadOnly Property ExternalPublishActionType As ExternalPublishActivityData.ExternalPublishActionType
        Get
            Return ExternalPublishActivityData.ExternalPublishActionType.Publish
        End Get
    End Property
End Class
