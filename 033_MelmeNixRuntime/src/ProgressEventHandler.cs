/*
 * Handler shape for the progress events of frame, project, catalog and topology.
 */
namespace MelmeNix.Runtime
{
    public delegate void ProgressEventHandler(object sender, ProgressEventArgs args);
}
