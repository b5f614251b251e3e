namespace IxneLia.SharedCodeCS.Entity.Voices
{
    /// <summary>
    /// SortCriteria data structure, that is holding information which fields to sort and the direction. 
    /// </summary>
    public class SortCriteria
    {
        public enum SortFields
        {
            CreationDate,
            Priority,
            Rule,
            PatientMrn,
            DictatingName,
            WorktypeId,
            TransAccount,
            Threshold,
            Duration,
            /// <summary>
            /// None means the slot is unused; all three sort slots start as None.
            /// </summary>
            None
        }

        public enum SortDirections
        {
            Ascending,
            Descending
        }

        public SortFields SortField1 = SortFields.None;

        public SortFields SortField2 = SortFields.None;

        public SortFields SortField3 = SortFields.None;

        /// <summary>
        /// A single direction applies to all three sort fields.
        /// </summary>
        public SortDirections SortDirection = SortDirections.Ascending;
    }
}
