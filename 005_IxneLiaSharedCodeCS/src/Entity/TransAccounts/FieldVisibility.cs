/*
 * Three visibility levels a field can have: required, optional or hidden.
 */
namespace IxneLia.SharedCodeCS.Entity.TransAccounts
{
    public enum FieldVisibility
    {
        Required,
        Optional,
        Hidden
    }
}
