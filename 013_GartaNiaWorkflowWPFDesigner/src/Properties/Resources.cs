namespace GartaNia.Workflow.WPFDesigner.Properties
{
    /// <summary>
    /// The designer's toolbox and activity icons. The image files are not part of the sources, so
    /// each icon is a blank 16 by 16 placeholder; SaveIcons writes them to the read-only folder.
    /// </summary>
    internal static class Resources
    {
        private static System.Drawing.Bitmap BlankIcon()
        {
            return new System.Drawing.Bitmap(16, 16);
        }

        internal static System.Drawing.Bitmap Cabinet_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap CustomIfElseActivity { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap DeleteDocumentActivity { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap Delete_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap DocumentFinishEditing_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap DocumentFromTemplate_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap ExternalPublish_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap ExternalUnpublish_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap FlowChart_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap FolderClosed_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap Journal_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap Move_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap OU_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap Publish_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap TaskChecked_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap Tick_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap Timer_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap WebRequest_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap application_run_plain_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap document_readcontent_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap element_into { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap email_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap nav_refresh_blue { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap notebook_edit { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap sign_document_16x16 { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap table_sql_run { get { return BlankIcon(); } }
        internal static System.Drawing.Bitmap window_gear { get { return BlankIcon(); } }
    }
}
