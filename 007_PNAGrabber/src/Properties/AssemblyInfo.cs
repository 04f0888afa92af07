[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("007_PNAGrabber.Tests")]
