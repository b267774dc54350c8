/*
 * Runs as a COM-visible task that publishes one document per execution. OnConnect records the
 * connecting user's account before the base connection is made, and OnExecute later uses that
 * account as the default requester. OnExecute resolves the document and splits the task arguments
 * into known settings and pass-through render arguments. It then builds a one-document batch from
 * the job route and submits it at once. GetArgument reads each known setting by its enum name,
 * with a fallback value.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Linq;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.InnoCielo.Meridian.Scripting;
using EC = FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
using FenveTor.Publisher.MeridianUI.Properties;

namespace FenveTor.Publisher.MeridianUI
{
    [ComVisible(true)]
    [Guid("534c18e8-ea6e-4622-bfbc-f63a187157ba")]
    [ClassInterface(ClassInterfaceType.AutoDispatch)]
    [ProgId("SymeTix.MeridianTask")]
    public class Task : BCTaskObject
    {
        /// <summary>
        /// Name of the batch built on each run; here the batch is never loaded, and a new one is
        /// created every time.
        /// </summary>
        private const string BatchDataName = "SymeTix.BatchMeridianTask";

        private String _submittedBy = null;

        public override string Description
        {
            get { return PublisherMeridianUIResources.TaskDescription; }
        }

        protected override void OnExecute(string currentObjectID, IDictionary<string, Object> arguments, out DateTime? runAgain)
        {
            // An out parameter must be set on every path; here it stays null.
            runAgain = null;

            if (this.Repository == null)
            {
                throw new InvalidOperationException(PublisherMeridianUIResources.InvalidOperation_ConnectionNotInitialized);
            }

            String documentId = currentObjectID;
            // An explicit current object wins; the DocumentID argument is read only when that ID
            // is null or empty.
            if (string.IsNullOrEmpty(documentId))
            {
                documentId = GetArgument<string> (arguments, TaskKnownArgument.DocumentID);
            }

            using (BCServiceProvider serviceProvider = new BCServiceProvider(this.Repository))
            {
                using (BCSMetadata metadata = new BCSMetadata(serviceProvider))
                {
                    Dictionary<String, Object> renderArguments = new Dictionary<string, object>();
                    string[] taskArgumentNames = Enum.GetNames(typeof(TaskKnownArgument));
                    foreach (var argumentName in arguments.Keys)
                    {
                        // Any key that matches a TaskKnownArgument name, ignoring case, is a task
                        // setting. Every other key, for example a custom "Scale", goes to the
                        // renderer unchanged.
                        if (!taskArgumentNames.Contains(argumentName, StringComparer.OrdinalIgnoreCase))
                        {
                            renderArguments[argumentName] = arguments[argumentName];
                        }
                    }
                    
                    Batch batch = new Batch(Task.BatchDataName);

                    // The JobCode argument carries both the job and the target; the target is
                    // passed to the batch document below.
                    EC.PublishingRoute route = EC.PublishingRoute.Parse(GetArgument<string>(arguments, TaskKnownArgument.JobCode, null));

                    batch.JobId = route.JobId;
                    batch.VaultDataStoreName = this.Repository.DataStoreName;
                    batch.VaultAddress = Utils.GetCorrectMachineName(this.Repository.AMServer.Address);
                    batch.PreventDuplicate = GetArgument<bool>(arguments, TaskKnownArgument.PreventDuplicate, false);
                    // Inverted: when FailOnDuplicate is absent it reads false, so
                    // ContinueOnDuplicate becomes true.
                    batch.ContinueOnDuplicate = !GetArgument<bool>(arguments, TaskKnownArgument.FailOnDuplicate, false);
                    // Falls back to the account captured in OnConnect; if no connect ran first,
                    // this is null.
                    batch.UserName = GetArgument<String>(arguments, TaskKnownArgument.UserName, this._submittedBy);

                    BatchDocument document = Utils.CreateBatchDocument(
                        this.Repository,
                        metadata,
                        documentId,
                        GetArgument<String>(arguments, TaskKnownArgument.RevisionID, null),
                        GetArgument<String>(arguments, TaskKnownArgument.PublishOptions, null),
                        GetArgument<String>(arguments, TaskKnownArgument.RenderOptions, null),
                        renderArguments,
                        false,
                        true,
                        route.TargetId
                        );

                    batch.Documents.Add(document);

                    Utils.SubmitBatch(serviceProvider, batch);
                }
            }
        }

        protected override bool OnConnect(ref string machineName, ref string vaultOrDataStoreName, ref string workAreaID, ref string userName, out string password)
        {
            using (BCServer server = new BCServer(machineName))
            {
                // Looks up the account for the connecting user name and keeps it for OnExecute
                // before the base class connects.
                this._submittedBy = server.UserDB.GetUserAccount(userName);
            }

            return base.OnConnect(ref machineName, ref vaultOrDataStoreName, ref workAreaID, ref userName, out password);
        }

        /// <summary>
        /// Looks up the value by the enum member's name and returns defaultValue when it is absent.
        /// A present value is cast directly, so its stored type must match T; for example, a boxed
        /// string "true" read as bool throws InvalidCastException.
        /// </summary>
        static T GetArgument<T>(IDictionary<string, Object> arguments, TaskKnownArgument argument, T defaultValue = default(T))
        {
            Object value;
            string key = argument.ToString();

            if (!arguments.TryGetValue(key, out value))
            {
                return defaultValue;
            }

            return (T)value;
        }
    }
}
