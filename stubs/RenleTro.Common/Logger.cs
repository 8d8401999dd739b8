// Stand-in for the maker's RenleTro.Logger library (AppLogger, FileLogger, WindowsEventLogLogger, LogLevel):
// only the members 002..005 call. No registry serves the original.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;

namespace RenleTro.Logger
{
    /// <summary>Severity of a message; a logger writes messages at or above (numerically at or below) its level.
    /// Holds every spelling the callers use.</summary>
    public enum LogLevel
    {
        Always = 0,
        Fatal = 1,
        Critical = 2,
        Error = 3,
        Err = Error,
        Eror = Error,
        ERRROR = Error,
        Warning = 4,
        Warn = Warning,
        Notice = 5,
        Diag = 6,
        Debug = 7,
        Trace = 8,
    }

    /// <summary>A destination for log lines.</summary>
    public abstract class LoggerBase
    {
        protected LoggerBase(LogLevel level) { Level = level; }

        public LogLevel Level { get; set; }

        public bool IsEnabled(LogLevel level) { return level <= Level; }

        public abstract void Write(LogLevel level, string message);

        // Several names share a value; lines show the plain one.
        private static readonly string[] mNames = { "Always", "Fatal", "Critical", "Error", "Warning", "Notice", "Diag", "Debug", "Trace" };

        public static string LevelName(LogLevel level)
        {
            int i = (int)level;
            return i >= 0 && i < mNames.Length ? mNames[i] : level.ToString();
        }
    }

    /// <summary>Appends lines to a text file (by default Logs/&lt;process&gt;.log beside the program).</summary>
    public class FileLogger : LoggerBase
    {
        private readonly object mLock = new object();

        public FileLogger(LogLevel level) : this(level, null) { }

        public FileLogger(LogLevel level, string path) : base(level)
        {
            if (string.IsNullOrEmpty(path))
                path = Path.Combine(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs"),
                                    Process.GetCurrentProcess().ProcessName + ".log");
            FilePath = path;
        }

        public string FilePath { get; private set; }

        public override void Write(LogLevel level, string message)
        {
            lock (mLock)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
                File.AppendAllText(FilePath, string.Format("{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}{3}",
                                                           DateTime.Now, LevelName(level), message, Environment.NewLine));
            }
        }
    }

    /// <summary>Writes entries to the system event log under the given source and log name.</summary>
    public class WindowsEventLogLogger : LoggerBase
    {
        public WindowsEventLogLogger(LogLevel level, string source, string logName) : base(level)
        {
            Source = source;
            LogName = logName;
        }

        public string Source { get; private set; }
        public string LogName { get; private set; }

        public override void Write(LogLevel level, string message)
        {
            EventLogEntryType type = level <= LogLevel.Error ? EventLogEntryType.Error
                                   : level == LogLevel.Warning ? EventLogEntryType.Warning
                                   : EventLogEntryType.Information;
            using (EventLog log = new EventLog(LogName, ".", Source))
                log.WriteEntry(message, type);
        }
    }

    /// <summary>Process-wide list of loggers; LogMsg honours each logger's level, LogMsgUncond writes to all.</summary>
    public static class AppLogger
    {
        private static readonly List<LoggerBase> mLoggers = new List<LoggerBase>();

        public static void Add(LoggerBase logger)
        {
            lock (mLoggers) mLoggers.Add(logger);
        }

        public static void Clear()
        {
            lock (mLoggers) mLoggers.Clear();
        }

        public static void LogMsg(LogLevel level, string format, params object[] args)
        {
            Log(level, false, format, args);
        }

        public static void LogMsgUncond(LogLevel level, string format, params object[] args)
        {
            Log(level, true, format, args);
        }

        private static void Log(LogLevel level, bool unconditional, string format, params object[] args)
        {
            LoggerBase[] loggers;
            lock (mLoggers) loggers = mLoggers.ToArray();
            string message = null;
            foreach (LoggerBase logger in loggers)
            {
                if (!unconditional && !logger.IsEnabled(level)) continue;
                // A logger that fails must not break the caller.
                try
                {
                    if (message == null)
                        message = (args == null || args.Length == 0) ? format : string.Format(format, args);
                    logger.Write(level, message);
                }
                catch (Exception) { }
            }
        }
    }
}
