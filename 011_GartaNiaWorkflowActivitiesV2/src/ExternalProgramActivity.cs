using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.Common;
using System;
using System.Activities;
using System.Diagnostics;
using System.IO;
using System.Threading;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class ExternalProgramActivity : SimpleActivity<ExternalProgramActivityData>
    {
        protected override void Validate(NativeActivityMetadata metadata)
        {
            if (this.ActivityData == null || this.ActivityData.ExternalExecutionList == null)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }

        protected override void AfterInternalExecute(NativeActivityContext context)
        {
            base.AfterInternalExecute(context);

            try
            {
                var result = ExternalProgramActivityResultData.Deserialize(ServerResult);
                if (result != null)
                {
                    string fileToCleanup = string.Empty;
                    var tryCount = 0;
                    const int MaxCreateScriptAttemptCount = 5;
                    while (tryCount < MaxCreateScriptAttemptCount)
                    {
                        try
                        {
                            fileToCleanup = TryCreateBat(result);
                            tryCount = MaxCreateScriptAttemptCount;
                        }
                        catch (Exception ex)
                        {
                            tryCount++;
                            Log("Try create bat Exception " + ex.Message);
                            Log("Try create bat Exception " + ex.StackTrace);
                        }
                    }

                    var runner = new ProgrammRunner(fileToCleanup);
                    ThreadStart starter = runner.TryExecuteSimple;

                    var thread = new Thread(starter);

                    thread.Start();
                }
            }
            catch (Exception ex)
            {
                Log("AfterInternalExecute Exception " + ex.Message);
                Log("AfterInternalExecute Exception " + ex.StackTrace);
            }
        }

        string FilePrefix = "temp_execute";

        string TryCreateBat(ExternalProgramActivityResultData resultData)
        {
            var path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FilePrefix + Guid.NewGuid().ToString() + ".bat");

            File.WriteAllText(path, resultData.ExecutionString);

            return path;
        }

        class ProgrammRunner
        {
            public string FileName { get; set; }

            public ProgrammRunner(string filename)
            {
                FileName = filename;
            }

            public void TryExecuteSimple()
            {
                Process process = Process.Start(FileName);
                process.WaitForExit();

                string cleanupMessage = string.Empty;
                GartaNia.Fundamentals.Functions.File.DeleteFile(FileName, ref cleanupMessage);
            }
        }
    }
}
