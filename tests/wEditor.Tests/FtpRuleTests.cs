/*
 * Checks two static FTPClient rules directly, without a server. ParseLine takes the current folder
 * and one directory-listing line, in either Unix ls style or DOS style. It returns an item with
 * the name, the full remote path, the kind and the size, or null when the line names no entry.
 * Combine joins a folder and a name into a path relative to the login folder.
 */
using wEditor.Extended;
using Xunit;

namespace wEditor.Tests
{
    /// <summary> The rules the FTP jobs rest on: reading a listing line and building remote paths. </summary>
    public class FtpRuleTests
    {
        /// <summary>
        /// The rows cover: a Unix file; a folder; an image found by its extension even in upper
        /// case; a link, which keeps the name before "-&gt;" and counts as a file; a DOS
        /// &lt;DIR&gt; row with size 0; and a DOS file. Names with spaces are kept whole.
        /// </summary>
        [Theory]
        [InlineData("-rw-r--r--   1 root     root         1536 Dec 15 12:40 a.txt", "a.txt", FTPListItem.TIPO.FILE, 1536)]
        [InlineData("drwxr-xr-x   2 root     root         4096 Dec 15  2025 sub", "sub", FTPListItem.TIPO.FOLDER, 4096)]
        [InlineData("-rw-r--r--   1 1000     1000           12 Jan  3 09:05 my photo.JPG", "my photo.JPG", FTPListItem.TIPO.IMMAGINE, 12)]
        [InlineData("lrwxrwxrwx   1 root     root            7 Jan  3 09:05 www -> public", "www", FTPListItem.TIPO.FILE, 7)]
        [InlineData("12-15-26  12:40PM       <DIR>          old site", "old site", FTPListItem.TIPO.FOLDER, 0)]
        [InlineData("12-15-2026  09:01       2048 logo.png", "logo.png", FTPListItem.TIPO.IMMAGINE, 2048)]
        public void ListingLinesGiveNameKindAndSize(string line, string name, FTPListItem.TIPO kind, long size)
        {
            FTPListItem item = FTPClient.ParseLine("site/blog", line);
            Assert.Equal(name, item.nome);
            Assert.Equal("site/blog/" + name, item.rootnome);
            Assert.Equal(kind, item.tipo);
            Assert.Equal(size, item.dimensioni);
        }

        [Theory]
        [InlineData("total 8")]
        [InlineData("drwxr-xr-x   2 root     root         4096 Dec 15 12:40 .")]
        [InlineData("drwxr-xr-x   2 root     root         4096 Dec 15 12:40 ..")]
        [InlineData("")]
        public void LinesThatNameNoEntryAreSkipped(string line)
        {
            // A "total" summary line, the "." and ".." entries and an empty line all give null.
            Assert.Null(FTPClient.ParseLine("", line));
        }

        [Theory]
        [InlineData("", "a.html", "a.html")]
        [InlineData("../", "a.html", "a.html")]
        [InlineData("site", "a.html", "site/a.html")]
        [InlineData("/site/blog/", "a.html", "site/blog/a.html")]
        public void RemotePathsAreRelativeToTheLoginFolder(string folder, string name, string path)
        {
            // "" and "../" both give the bare name. Leading and trailing slashes of the folder are
            // dropped before the "/" join.
            Assert.Equal(path, FTPClient.Combine(folder, name));
        }
    }
}
