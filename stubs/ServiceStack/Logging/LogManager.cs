// Stand-in for ServiceStack v3 logging (ServiceStack.Logging), outside code not to be had here: loggers are handed on
// to log4net.
using System;

namespace ServiceStack.Logging
{
    public interface ILog
    {
        void Debug(object message);
        void Info(object message);
        void Warn(object message);
        void Error(object message);
        void Error(object message, Exception exception);
    }

    public static class LogManager
    {
        public static ILog GetLogger(Type type) => new Log4NetLogger(log4net.LogManager.GetLogger(type));

        public static ILog GetLogger(string typeName) => new Log4NetLogger(log4net.LogManager.GetLogger(typeof(LogManager).Assembly, typeName));

        private class Log4NetLogger : ILog
        {
            private readonly log4net.ILog log;

            public Log4NetLogger(log4net.ILog log) { this.log = log; }

            public void Debug(object message) => log.Debug(message);
            public void Info(object message) => log.Info(message);
            public void Warn(object message) => log.Warn(message);
            public void Error(object message) => log.Error(message);
            public void Error(object message, Exception exception) => log.Error(message, exception);
        }
    }
}
