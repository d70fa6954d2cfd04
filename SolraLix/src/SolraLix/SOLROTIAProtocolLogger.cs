using MailKit;
using System;
using System.IO;
using System.Text;
using SOLROTIALogger = AlmeDex.OBVARIX.Logger.DPSLogger;

namespace SolraLix
{
    /// <summary>
    /// Protocol log of the mail clients in debug mode: MailKit's ProtocolLogger (secrets redacted)
    /// writing to the given stream (the console), or without one to SOLROTIALogger at Trace level,
    /// one log line per protocol line.
    /// </summary>
    public class SOLROTIAProtocolLogger : ProtocolLogger
    {
        public SOLROTIAProtocolLogger() : base(new LoggerStream(), false)
        {
        }

        public SOLROTIAProtocolLogger(Stream stream) : base(stream, true)
        {
        }

        /// <summary>
        /// Write-only stream that hands each completed line to SOLROTIALogger.
        /// </summary>
        private class LoggerStream : Stream
        {
            private readonly StringBuilder line = new StringBuilder();

            public override void Write(byte[] buffer, int offset, int count)
            {
                line.Append(Encoding.UTF8.GetString(buffer, offset, count));
                int end;
                while ((end = line.ToString().IndexOf('\n')) >= 0)
                {
                    SOLROTIALogger.WriteLog(SOLROTIALogger.LogLevel.Trace, line.ToString(0, end).TrimEnd('\r'));
                    line.Remove(0, end + 1);
                }
            }

            public override bool CanRead => false;
            public override bool CanSeek => false;
            public override bool CanWrite => true;
            public override long Length => throw new NotSupportedException();
            public override long Position { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }
            public override void Flush() { }
            public override int Read(byte[] buffer, int offset, int count) => throw new NotSupportedException();
            public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();
            public override void SetLength(long value) => throw new NotSupportedException();
        }
    }
}
