/*
 * Places one signature tab for a signer on a document page. It stores the position and page size
 * in document units and gets the pixel values by dividing by DopToPixRate, which
 * EnvelopeDocumentPresentationEntity.UpdateDimensionUnits sets.
 */
using SigningEnums;
using System;

namespace SigningModel
{
    public class EnvelopeDocumentTabEntity
    {
        public int TabId { get; set; }
        public Guid? SignerId { get; set; }
        public Guid? DocumentId { get; set; }
        public int Page { get; set; }
        public SignatureType TabType { get; set; }

        public double PosX { get; set; }    // left        
        public double PosY { get; set; }    // top 
        public double? PageWidth { get; set; }
        public double? PageHeight { get; set; }

        // Position and dimensions in pixels
        public double? PosXPx { get { return ToPixels(PosX); } }
        public double? PosYPx { get { return ToPixels(PosY); } }
        public double? PageWidthPx { get { return ToPixels(PageWidth); } }
        public double? PageHeightPx { get { return ToPixels(PageHeight); } }

        public string ExternalSignerId { get; set; }
        public int ImageIndex { get; set; }
        public double DopToPixRate { get; set; }

        /// <summary>
        /// A null input stays null through lifted division, and if DopToPixRate is left at 0, a
        /// nonzero size becomes infinity. For example, PosX 100 with a rate of 0.5 gives PosXPx
        /// 200.
        /// </summary>
        private double? ToPixels(double? size)
        {
            return size / DopToPixRate;
        }

        private double? FromPixels(double? sizePx)
        {
            return DopToPixRate * sizePx;
        }
    }
}
