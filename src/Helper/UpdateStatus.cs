namespace Helper
{
    public enum UpdateStatus
    {

        /// <summary>
        ///     Download succeed
        /// </summary>
        DownloadSucceed = 0,

        /// <summary>
        ///    Download failed
        /// </summary>
        DownloadFailed = 1,

        /// <summary>
        ///     Downloading
        /// </summary>
        Downloading = 2,

        /// <summary>
        ///     Network unavailable
        /// </summary>
        NetworkUnAvailable = 3,


        /// <summary>
        ///    Update failed
        /// </summary>
        UpdateFailed = 4
    }
}
