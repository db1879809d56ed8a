/*
 * Describes one rendered page of a document in document units and in pixels, and copies its
 * units-per-pixel ratio onto the page's signer tabs.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace SigningModel
{
    public class EnvelopeDocumentPresentationEntity
    {
        public MemoryStream PageContent;

        public Guid PageId { get; set; }
        public Guid? DocumentId { get; set; }
        public int Page { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }
        public double WidthPixels { get; set; }
        public double HeightPixels { get; set; }
        public string DocumentTitle { get; set; }
        public int PagesCount { get; set; }
        public int Sort { get; set; }
        public List<EnvelopeDocumentTabEntity> SignerTabs { get; set; }
        public double DopToPixRate { get { return Width / WidthPixels; } }
        public string GarretraQueryString { get; set; }

        /// <summary>
        /// Call after Width, WidthPixels and SignerTabs are set, because a null SignerTabs throws.
        /// For example, Width 595 over WidthPixels 1190 gives a ratio of 0.5 on every tab.
        /// </summary>
        public void UpdateDimensionUnits()
        {
            foreach (var tab in SignerTabs)
            {
                tab.DopToPixRate = DopToPixRate;
            }
        }
    }
}
