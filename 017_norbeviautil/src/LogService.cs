/*
 * Wraps a log4net logger behind level-named methods that pass the message, and an optional
 * exception, straight to it, and keeps one process-wide stopwatch for timing. An instance gets its
 * logger from LogManager by name or by type at construction, while CreateInstance hands back a
 * logger with no wrapper. Whether a call writes anything depends on the log4net configuration in
 * force, such as the one AppPathService loads.
 */
using System;
using System.Diagnostics;
namespace norbevia.util
{
    /// <summary>
    /// 日志记录
    /// </summary>
    public class LogService
    {
        /// <summary>
        /// Set by either constructor and never reassigned; every instance member below delegates to
        /// it.
        /// </summary>
        log4net.ILog logMgr = null;
       

        /// <summary>
        /// 创建一个实例
        /// </summary>
        /// <param name="logName"></param>
        public LogService(string logName)
        {
            logMgr = log4net.LogManager.GetLogger(logName);
        }
        /// <summary>
        /// Returns the log4net logger itself for callers that want the raw interface instead of
        /// this wrapper.
        /// </summary>
        public static log4net.ILog CreateInstance(string logName)
        {
            return log4net.LogManager.GetLogger(logName);
        }
        /// <summary>
        /// One stopwatch shared by all callers. StartWatch resets and restarts it and EndWatch
        /// stops it, so overlapping timings interfere: each StartWatch discards the measurement in
        /// progress.
        /// </summary>
        private static Stopwatch swatch = new Stopwatch();
        public static void StartWatch()
        {
            swatch.Reset();
            swatch.Start();
        }
        /// <summary>
        /// Stops the shared watch and turns milliseconds into seconds, e.g. 1534 ms gives 1.534, so
        /// resolution is one millisecond. A repeated call returns the same value because the
        /// stopped watch no longer advances, and a call before any StartWatch returns 0.
        /// </summary>
        public static double EndWatch()
        {
            swatch.Stop();
            return swatch.ElapsedMilliseconds / 1000d;
        }
        /// <summary>
        /// 创建一个实例
        /// </summary>
        /// <param name="type"></param>
        public LogService(Type type)
        {
            logMgr = log4net.LogManager.GetLogger(type);
        }

        /// <summary>
        /// 获取Logger访问接口，可使用该功能访问log4net的所有功能 
        /// </summary>
        public log4net.ILog getLogger
        {
            get
            {
                return this.logMgr;
            }
        }

        /// <summary>
        /// 是否启用Debug级别记录 
        /// </summary>
        public bool IsDebugEnabled
        {
            // These level checks let a caller skip building a costly message when that level is
            // switched off.
            get
            {
                return this.logMgr.IsDebugEnabled;
            }
        }

        /// <summary>
        /// 是否启用Error级别记录 
        /// </summary>
        public bool IsErrorEnabled
        {
            get
            {
                return this.logMgr.IsErrorEnabled;
            }
        }

        /// <summary>
        /// 是否启用Fatal级别记录 
        /// </summary>
        public bool IsFatalEnabled
        {
            get
            {
                return this.logMgr.IsFatalEnabled;
            }
        }

        /// <summary>
        /// 是否启用Info级别记录 
        /// </summary>
        public bool IsInfoEnabled
        {
            get
            {
                return this.logMgr.IsInfoEnabled;
            }
        }

        /// <summary>
        /// 是否启用Warn级别记录 
        /// </summary>
        public bool IsWarnEnabled
        {
            get
            {
                return this.logMgr.IsWarnEnabled;
            }
        }

        /// <summary>
        /// 记录Debug级别的log信息 
        /// </summary>
        /// <param name="message">记录的信息</param>
        public void Debug(Object message)
        {
            // Each logging method below forwards its arguments unchanged; log4net renders the
            // message object, and nothing is caught here.
            this.logMgr.Debug(message);
        }

        /// <summary>
        /// 记录Debug级别的log信息 
        /// </summary>
        /// <param name="message">需记录的信息</param>
        /// <param name="exception">与该信息相关联的异常信息</param>
        public void Debug(Object message, Exception exception)
        {
            this.logMgr.Debug(message, exception);
        }

        /// <summary>
        /// 记录Error级别的log信息  
        /// Error指出虽然发生错误事件，但仍然不影响系统的继续运行
        /// </summary>
        /// <param name="message">需记录的信息</param>
        public void Error(Object message)
        {
            this.logMgr.Error(message);
        }

        /// <summary>
        /// 记录Error级别的log信息  
        /// Error指出虽然发生错误事件，但仍然不影响系统的继续运行
        /// </summary>
        /// <param name="message">需记录的信息</param>
        /// <param name="exception">与该信息相关联的异常信息</param>
        public void Error(Object message, Exception exception)
        {
            this.logMgr.Error(message, exception);
        }

        /// <summary>
        /// 记录Fatal级别的log信息  
        /// 指出每个严重的错误事件将会导致应用程序的退出，这是最高的记录级别,尤其关注
        /// </summary>
        /// <param name="message">需记录的信息</param>
        public void Fatal(Object message)
        {
            this.logMgr.Fatal(message);
        }

        /// <summary>
        /// 记录Fatal级别的log信息  
        /// </summary>
        /// <param name="message">需记录的信息</param>
        /// <param name="exception">与该信息相关联的异常信息</param>
        public void Fatal(Object message, Exception exception)
        {
            this.logMgr.Fatal(message, exception);
        }

        /// <summary>
        /// 记录信息级别的log信息  
        /// </summary>
        /// <param name="message">需记录的信息</param>
        public void Info(Object message)
        {
            this.logMgr.Info(message);
        }
        
        /// <summary>
        /// 记录信息级别的log信息  
        /// </summary>
        /// <param name="message">需记录的信息</param>
        /// <param name="exception">与该信息相关联的异常信息</param>
        public void Info(Object message, Exception exception)
        {
            this.logMgr.Info(message, exception);
        }

        /// <summary>
        /// 记录Warn级别的log信息  
        /// Warn指出潜在的不期望行为或错误状态
        /// </summary>
        /// <param name="message">需记录的信息</param>
        public void Warn(Object message)
        {
            this.logMgr.Warn(message);
        }
        
        /// <summary>
        /// 记录Warn级别的log信息  
        /// Warn指出潜在的不期望行为或错误状态
        /// </summary>
        /// <param name="message">需记录的信息</param>
        /// <param name="exception">与该信息相关联的异常信息</param>
        public void Warn(Object message, Exception exception)
        {
            this.logMgr.Warn(message, exception);
        }
    }
}
