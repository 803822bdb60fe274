namespace EnterpriseDT.Google.GData.Spreadsheets
{
    /// <summary>
    /// Indicates whether blank cells should be included in the feed.
    /// </summary>
    public enum ReturnEmptyCells
    {
        /// <summary>Perform no special handling, choose the server default</summary>
        serverDefault,

        /// <summary>If set, blank cells are returned</summary>
        yes,

        /// <summary>If set, blank cells are not returned</summary>
        no,
    }
}
