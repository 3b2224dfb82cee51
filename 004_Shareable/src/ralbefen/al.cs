namespace ralbefen
{
    /// <summary>
    /// Hidden-string helper: hands the text on to Shareable.StringDecoder.
    /// </summary>
    internal static class al
    {
        internal static string lx(string value)
        {
            return Shareable.StringDecoder.Decode(value);
        }
    }
}
