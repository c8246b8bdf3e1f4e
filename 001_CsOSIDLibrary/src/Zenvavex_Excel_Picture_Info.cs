/*
 * Pairs an OpenXml spreadsheet Picture with its IdPartPair; the remaining fields are private to
 * this class.
 */
using DocumentFormat.OpenXml.Drawing.Spreadsheet;
using DocumentFormat.OpenXml.Packaging;

namespace CsOSIDLibrary
{
    internal class Zenvavex_Excel_Picture_Info
    {
        string RelationshipId;
        internal IdPartPair IdPartPair;
        internal Picture picture;
        string picName;
        string picTitle;
    }
}
