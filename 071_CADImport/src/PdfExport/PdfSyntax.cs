/*
 * Fixed lines for the start and the end of a PDF file, written around the generated content.
 */
using System;

namespace PdfExport
{
    internal abstract class PdfSyntax
    {
        /// <summary>
        /// Stops after /Kids, so the list of page references must be written next.
        /// </summary>
        public static readonly string[] PdfHeaderLines = new string[]
        {
            "%PDF-1.4",
            "1 0 obj",
            "<< /Type /Catalog",
            "/Pages 2 0 R",
            ">>",
            "endobj",
            "2 0 obj",
            "<< /Type /Pages",
            "/Kids"
        };

        public static readonly string[] PdfTrailerLines = new string[]
        {
            "trailer",
            "",
            "/Root 1 0 R",
            "/Info 3 0 R",
            ">>",
            "startxref",
            "",
            "%%EOF"
        };
    }

}
