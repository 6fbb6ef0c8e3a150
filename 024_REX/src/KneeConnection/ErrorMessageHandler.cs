using Autodesk.REX.Common;

namespace KneeConnection
{
    /// <summary>
    /// Receives a message of the knee-joint factory and its level; the extension's ReportError
    /// logs it and shows the errors of the highest level at once.
    /// </summary>
    /// <param name="text">Текст сообщения</param>
    /// <param name="msgType">Тип сообщения</param>
    public delegate void ErrorMessageHandler(string text, REXErrorLevel msgType);
}
