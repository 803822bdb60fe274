namespace EnterpriseDT.Google.GData.Extensions.Apps
{
    /// <summary>
    /// Indicates whether a monitor delivers at a full-message or header-only level.
    /// </summary>
    public enum MonitorLevel
    {
        /// <summary>
        /// No explicit values are given, so FULL_MESSAGE is 0 and the default for an unset field;
        /// reordering these members changes every stored or compared value.
        /// </summary>
        FULL_MESSAGE,
        /// <summary>
        /// Header-only monitoring delivers message headers without the body, so anything needing
        /// content must use FULL_MESSAGE.
        /// </summary>
        HEADER_ONLY,
    }

    /// <summary>
    /// The kind of user that can use a filter. 
    /// </summary>
    public enum PermissionLevel
    {
        /// <summary>allow owner</summary>
        Owner,

        /// <summary>allow authenticated member</summary>
        Member,

        /// <summary>allow all users in the domain</summary>
        Domain,

        /// <summary>allow anyone on Internet</summary>
        Anyone,
    }

    /// <summary>
    /// The kind of request details returned from the domain controller
    /// </summary>
    public enum RequestStatus
    {
        /// <summary>request has been accepted but not processed (completed) yet</summary>
        PENDING,

        /// <summary>request has been completed without errors</summary>
        COMPLETED,

        /// <summary>request has been completed but with errors</summary>
        ERROR,

        /// <summary>request has been expired</summary>
        EXPIRED,

        /// <summary>delete all folders that has this request number</summary>
        MARKED_DELETE,

        /// <summary>all folders for this request number has been deleted</summary>
        DELETED,
    }
}
