// Stand-in for the TaskScheduler package's TaskService (a wrapper of the Windows Task Scheduler
// service, which Mono lacks). It keeps each registered task as an XML file in a folder of its own
// (TASKSCHEDULER_STANDIN_DIR, else <LocalApplicationData>/TaskScheduler) and lists them back.
// It runs nothing. Only the members LanteNo calls are here.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Microsoft.Win32.TaskScheduler
{
    public class TaskService : IDisposable
    {
        public TaskService()
        {
            string dir = Environment.GetEnvironmentVariable("TASKSCHEDULER_STANDIN_DIR");
            if (string.IsNullOrEmpty(dir))
                dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TaskScheduler");
            Directory.CreateDirectory(dir);
            RootFolder = new TaskFolder(dir);
        }

        public TaskFolder RootFolder { get; }

        public IEnumerable<Task> AllTasks
        {
            get { return Directory.GetFiles(RootFolder.Dir, "*.xml").OrderBy(f => f).Select(Task.Load).ToList(); }
        }

        public TaskDefinition NewTask()
        {
            return new TaskDefinition();
        }

        public void Dispose()
        {
        }
    }

    public class TaskFolder
    {
        internal TaskFolder(string dir)
        {
            Dir = dir;
        }

        internal string Dir { get; }

        // As the package does for a definition whose principal is left as it is: the current user, with an
        // interactive token (the task runs only while that user is logged on).
        public Task RegisterTaskDefinition(string path, TaskDefinition definition)
        {
            return RegisterTaskDefinition(path, definition, TaskCreation.CreateOrUpdate, null, null, null);
        }

        public Task RegisterTaskDefinition(string path, TaskDefinition definition, TaskCreation createType, string userId, string password, TaskLogonType logonType)
        {
            return RegisterTaskDefinition(path, definition, createType, userId, password, (TaskLogonType?)logonType);
        }

        // The password is not kept: the stand-in never runs the task.
        private Task RegisterTaskDefinition(string path, TaskDefinition definition, TaskCreation createType, string userId, string password, TaskLogonType? logonType)
        {
            string name = path.Split('\\', '/').Last(p => p.Length > 0);
            if (name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
                throw new ArgumentException("Invalid task name: " + name);
            Task task = new Task(name, definition, userId ?? Environment.UserName, logonType?.ToString() ?? "InteractiveToken");
            task.Save(Path.Combine(Dir, name + ".xml"));
            return task;
        }
    }

    public enum TaskCreation
    {
        CreateOrUpdate = 6
    }

    public enum TaskLogonType
    {
        Password = 1,
        InteractiveToken = 3,
        ServiceAccount = 5
    }
}
