namespace Shareable {
    public static class MyKeys {
        /// <summary>
        /// String keys for user-facing error and confirmation messages, looked up elsewhere by
        /// these exact values.
        /// </summary>
        public const string ERROR_UNKNOWN = "error_unknown";
        public const string ERROR_LOCKED_OUT = "error_locked_out";
        public const string ERROR_FILE_NOT_FOUND = "error_file_not_found";
        public const string SUCCESSFULLY_ACTIVATED = "successfully_activated";
        public const string SUCCESSFULLY_REGISTERED = "successfully_registered";
        public const string SUCCESSFULLY_SUBMITTED = "successfully_submitted";
    }
}
