// Stand-in written for this project from the calls in the copied SDK files beside it (the rest of
// the Adobe PDF Services SDK client is not in the repository). Only the members those files use.
using System;
using System.Diagnostics;

namespace Adobe.PDFServicesSDK.Logging
{
    /// <summary>
    /// Logger of one class. Messages go to System.Diagnostics.Trace, prefixed with level and class.
    /// </summary>
    public interface ILog
    {
        void Debug(string message);
        void Info(string message);
        void Error(string message);
    }

    public static class LogProvider
    {
        public static ILog For<T>()
        {
            return new TraceLog(typeof(T).Name);
        }

        private class TraceLog : ILog
        {
            private readonly string name;

            public TraceLog(string name)
            {
                this.name = name;
            }

            public void Debug(string message) => Write("DEBUG", message);

            public void Info(string message) => Write("INFO", message);

            public void Error(string message) => Write("ERROR", message);

            private void Write(string level, string message)
            {
                Trace.WriteLine($"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {level} {name} - {message}");
            }
        }
    }
}
