Imports AutoProxy

Module Module1

    Sub Main()

        'Define variables
        Dim StrParams As String
        Dim [ParamArray]() As String
        Dim StrProxyURL As String = ""
        Dim StrDestinationURL As String = ""
        Dim StrProxy As String = ""
        Dim ArrProxy() As String

        'Read any paramaters that may have been passed to the function
        StrParams = Command()


        ' A single argument has no space and falls through to usage. InStr gives a position, and
        ' any nonzero value counts as True.
        If InStr(StrParams, " ") Then
            'If paramters do exist then we need to read them now
            [ParamArray] = Split(StrParams, " ")

            ' Exactly two tokens are required. Doubled spaces create empty tokens, so they also
            ' lead to usage.
            If UBound([ParamArray]) = 1 Then
                'Verify that both parameters are valid URLs
                If LCase(Left([ParamArray](0), 7)) = "http://" And LCase(Left([ParamArray](1), 7)) = "http://" Then
                    'We have a valid URL - that is one positive
                    StrProxyURL = [ParamArray](0)
                    StrDestinationURL = [ParamArray](1)

                    'Read the value of Proxy
                    StrProxy = ResolveProxyForURL(StrProxyURL, StrDestinationURL)

                    'Write the value of proxy to the screen
                    If InStr(StrProxy, ";") Then
                        'This must be a list of proxy servers
                        ArrProxy = Split(StrProxy, ";")

                        Console.WriteLine("List of viable proxies:")
                        ' This reuses StrProxy as the loop variable, so afterwards it holds only
                        ' the last entry.
                        For Each StrProxy In ArrProxy
                            Console.WriteLine(StrProxy)
                        Next
                        'Set the primary proxy
                        Console.WriteLine("Primary Proxy=" & ArrProxy(0))

                    Else
                        'We only have one proxy server to report
                        If StrProxy = "" Then
                            ' An empty result from the resolver is reported as a direct
                            ' connection.
                            Console.WriteLine("Proxy=DIRECT")
                        ElseIf InStr(StrProxy, "ERROR: ") > 0 Then
                            Console.WriteLine(StrProxy)
                        Else
                            Console.WriteLine("Proxy=" & StrProxy)
                        End If
                    End If

                Else
                    'We do not have a valid URL - Print usage
                    PrintUsage()
                End If

            Else
                'We do not have a valid URL - Print usage
                'It should be Autoproxy.pac followed by a Destination URL
                PrintUsage()
            End If
        Else
            'If no paramters, then we again need to print usage tips
            PrintUsage()
        End If

    End Sub

    Public Sub PrintUsage()

        'This just prints the help text based on proper usage
        Console.WriteLine("")
        Console.WriteLine("Autoproxy Resolve version 1.1")
        Console.WriteLine("Resolves the appropriate proxy server for the specified URL based on the Autoproxy rules")
        Console.WriteLine("Written by Jane Doe")
        Console.WriteLine("Copyright Example Corporation 2006 released under the Gnu Public License version 2")
        Console.WriteLine("")
        Console.WriteLine("")
        Console.WriteLine("Usage:")
        Console.WriteLine("AutoproxyResolve.exe <Autoproxy URL> <Destination URL>")
        Console.WriteLine(vbTab & "<Autoproxy URL> - URL of the Autoproxy web server .pac file")
        Console.WriteLine(vbTab & "<Destination URL> - URL of the webpage you are attempting to retrieve")
        Console.WriteLine("")
        Console.WriteLine("Returns:")
        Console.WriteLine(vbTab & "DIRECT if no proxy is needed to connect to the server")
        Console.WriteLine(vbTab & "When one proxy server is returned, the proxy server and port")
        Console.WriteLine(vbTab & "When more than one proxy server is returned, the list of proxy servers and associated ports")
        Console.WriteLine("")
    End Sub

    Public Function ResolveProxyForURL(ByVal StrProxyURL As String, ByVal StrDestinationURL As String) As String
        Dim StrProxy As String = ""
        ' The constructor takes the destination first and the .pac address second, the reverse of
        ' this function's parameters. It sits outside the Try, so exceptions it throws are not
        ' turned into the error text.
        Dim clsAutoProxy As New AutoProxy.Class1(StrDestinationURL, StrProxyURL)
        Try
            StrProxy = clsAutoProxy.GetProxyForUrl()

        Catch
            ' Every failure becomes this one message. Main detects it by the "ERROR: " text, and
            ' it holds no ";", so it is never split as a list.
            StrProxy = "ERROR: Unable to connect to AutoProxy URL to resolve Proxy Server"
        End Try
        Return StrProxy
    End Function

End Module
