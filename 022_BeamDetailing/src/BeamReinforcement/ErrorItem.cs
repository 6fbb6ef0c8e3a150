namespace BeamReinforcement
{
    /// <summary>
    /// An error found while reading the host elements or generating the reinforcement: its kind
    /// and the text added to the kind's message.
    /// </summary>
    internal class ErrorItem
    {
        public ErrorKind Kind;
        public string Message;

        public ErrorItem(ErrorKind kind, string message)
        {
            Kind = kind;
            Message = message;
        }
    }
}
