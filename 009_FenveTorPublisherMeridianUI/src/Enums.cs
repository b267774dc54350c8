/*
 * Defines the job kinds, numbered 0 to 3, and the known task arguments, which start at 1 and rise
 * by one per member.
 */
namespace FenveTor.Publisher.MeridianUI
{
    internal enum JobType
    {
        Rendition = 0,
        UpdateTBToDoc = 1,
        UpdateTBFromDoc = 2,
        UpdateRefs = 3
    }
    // enum di comodo per accedere agli argomenti conosciuti
    internal enum TaskKnownArgument
    {
        JobCode = 1,
        /// <summary>
        /// Implicit values follow from JobCode = 1, so DocumentID is 2 and FeedbackProperty is 9.
        /// </summary>
        DocumentID,
        RevisionID,
        PublishOptions,
        RenderOptions,
        UserName,
        PreventDuplicate,
        FailOnDuplicate,
        FeedbackProperty
    }
}
