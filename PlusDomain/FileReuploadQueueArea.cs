/*
 * Two queue areas numbered from 1, so a default zero names neither.
 */
namespace PlusDomain {
    public enum FileReuploadQueueArea {
        ARCHIVE_MANIFESTS = 1,
        ARCHIVE_DATFILES = 2
    }
}
