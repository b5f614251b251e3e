/*
 * Two serialization formats, with Binary as 0 and Document as 1.
 */
using System.Runtime.Serialization.Formatters;
namespace IxneLia.SharedCodeCS
{
    #region SerializedFormat

    public enum SerializedFormat
    {
        Binary = 0,
        Document = 0x1
    }

    #endregion
}
