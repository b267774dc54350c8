using Xunit;

// The suite's static caches (IniSettingsHelper) and its WinForms pages are shared by the whole process,
// so the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]
