using Xunit;

// XLSDocument creates a Windows Forms control, and Mono's X11 driver is not safe to set up from two threads: tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]
