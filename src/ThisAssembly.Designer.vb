'''<summary>
'''   Provides compile-time git information in your program.
'''</summary>
<Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
Friend Class ThisAssembly

    '''<summary>
    '''   Provides compile-time git information in your program.
    '''</summary>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Class Git

        '''<summary>
        '''  Indicates if the repository had any modified files.
        '''</summary>
        Public Const IsDirty As Boolean = False

        '''<summary>
        '''  Indicates if the repository had any modified files as a string.
        '''</summary>
        Public Const IsDirtyString As String = "False"

        '''<summary>
        '''   The URL of the git repository.
        '''</summary>
        Public Const RepositoryUrl As String = "devuser@203.0.113.10:/home/git/HotelSipAdminTool"

        '''<summary>
        '''   The active branch during compilation.
        '''</summary>
        Public Const Branch As String = "master"

        '''<summary>
        '''   The hash of the commit during compilation.
        '''</summary>
        Public Const Commit As String = "5ec7d46"

        '''<summary>
        '''   The SHA-1 hash of the commit during compilation.
        '''</summary>
        Public Const Sha As String = "5ec7d46b575cf63bd06c312c0f59ce740c3768ed"

        '''<summary>
        '''   The date of the latest commit.
        '''</summary>
        Public Const CommitDate As String = "2024-02-20T16:47:32+08:00"

        '''<summary>
        '''   Number of commits in the active branch when this assembly was compiled.
        '''</summary>
        Public Const Commits As String = "0"

        '''<summary>
        '''   The last tag in the active branch.
        '''</summary>
        Public Const Tag As String = "v4.3.7"

        '''<summary>
        '''   The base tag of git describe (portion before the '-').
        '''</summary>
        Public Const BaseTag As String = "v4.3.7"

        '''<summary>
        '''   Provides compile-time git base version information in your program.
        '''</summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
        Public Class BaseVersion

            '''<summary>
            '''   The Major portion of the git base version.
            '''</summary>
            Public Const Major As String = "4"

            '''<summary>
            '''   The Minor portion of the git base version.
            '''</summary>
            Public Const Minor As String = "3"

            '''<summary>
            '''   The Patch portion of the git base version.
            '''</summary>
            Public Const Patch As String = "7"

        End Class

        '''<summary>
        '''   Provides compile-time git sem-ver information in your program.
        '''</summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
        Public Class SemVer

            '''<summary>
            '''   The Major portion of the sem-ver.
            '''</summary>
            Public Const Major As String = "4"

            '''<summary>
            '''   The Minor portion of the sem-ver.
            '''</summary>
            Public Const Minor As String = "3"

            '''<summary>
            '''   The Patch portion of the sem-ver.
            '''</summary>
            Public Const Patch As String = "7"

            '''<summary>
            '''   The Label portion of the sem-ver.
            '''</summary>
            Public Const Label As String = ""

            '''<summary>
            '''   The Label portion of the sem-ver prepended with a dash if necessary.
            '''</summary>
            Public Const DashLabel As String = ""

            '''<summary>
            '''   The source of the sem-ver.
            '''</summary>
            Public Const Source As String = "Tag"
        End Class

    End Class

End Class
