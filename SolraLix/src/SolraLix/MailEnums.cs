// The download filter and marking enums stand in the global namespace beside CDownlFilter, so the
// dashboard's forms name them without a using.

/// <summary>
/// What a CDownlFilter compares: the From header (an address or a part of it, such as a domain),
/// or the presence of a header named by the filter value.
/// </summary>
public enum FilterDownlBy { Sender, HeaderExist }

/// <summary>
/// How a filter joins the filters before it in IMAPServer.DownlFilter; the first filter stands alone.
/// </summary>
public enum FilterOperator { And, Or }

/// <summary>
/// When a downloaded message is flagged Seen (and Deleted, with DeleteMsgFromServer):
/// AfterDownload by IMAPServer once OnDownloadMessage returns; onExit and MARK_TIMING_OP_IMMEDIATE
/// by the OnDownloadMessage handler itself through IMAPServer.ifolder; NoOperation never.
/// </summary>
public enum TimingMarkingOperation { NoOperation, AfterDownload, onExit, MARK_TIMING_OP_IMMEDIATE }

namespace SolraLix
{
    /// <summary>
    /// Where the sent message's .eml copy goes (the dashboard's SaveMailAs): a file in
    /// HistorySavePath, or the database.
    /// </summary>
    public enum HistoryType { File = 0, DB = 1 }
}
