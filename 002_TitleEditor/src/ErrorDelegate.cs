namespace TitleEditor
{
    /// <summary>
    /// A call without arguments, used to marshal work onto the UI thread.
    /// </summary>
    public delegate void ErrorDelegate();
}
