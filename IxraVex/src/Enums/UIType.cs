namespace IxraVex.Enums
{
    /// <summary>
    /// The host's kind of user interface; it picks the icon of the forms.
    /// </summary>
    public enum UIType
    {
        Standard,
        Keystroke
    }
}
