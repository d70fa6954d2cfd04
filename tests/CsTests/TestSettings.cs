using Xunit;

// The parts under test share process-wide state (the logger's static configuration, the registry,
// the working folder), so the test classes run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]
