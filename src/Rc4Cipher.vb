''' <summary>
''' Implements the RC4 stream cipher: a 256-entry state is scheduled from the key, then a keystream
''' is generated and XORed with the input byte by byte. Because XOR with the same keystream undoes
''' itself, Decrypt simply calls Crypt.
''' </summary>
Public NotInheritable Class Rc4Cipher

    Public Shared Function Crypt(ByVal key As Byte(), ByVal input As Byte()) As Byte()
        Dim i, n, j, k, temp As Integer

        Dim keyBytes(255) As Integer
        Dim state As Integer() = New Integer(255) {}
        Dim output As Byte() = New Byte(input.Length - 1) {}

        n = 0
        Do
            ' The key repeats to fill 256 slots, so a 5-byte key puts key(2) into slot 7. An empty
            ' key makes Mod divide by zero, so the key needs at least one byte.
            keyBytes(n) = key(n Mod key.Length)
            state(n) = n

            n += 1
        Loop While n <= 255
        ' Resets both n and j to 0 in one step before the key-scheduling pass.
        j = Assign(n, 0)

        While n < 256
            j = (j + state(n) + keyBytes(n)) Mod 256
            temp = state(n)
            state(n) = state(j)
            state(j) = temp

            n += 1
        End While

        ' n, j and i all restart at 0; from here n indexes the input and output arrays.
        i = Assign(j, Assign(n, 0))

        While n < input.Length
            i += 1
            i = i Mod 256
            j += state(i)
            j = j Mod 256
            temp = state(i)
            state(i) = state(j)
            state(j) = temp

            ' Output byte n is the input byte XORed with the state entry at (state(i)+state(j))
            ' mod 256. The state is rebuilt on every call, so the same key always yields the same
            ' keystream.
            k = state((state(i) + state(j)) Mod 256)
            output(n) = CByte(input(n) Xor k)

            n += 1
        End While
        Return output
    End Function

    Public Shared Function Decrypt(ByVal key As Byte(), ByVal input As Byte()) As Byte()
        Return Crypt(key, input)
    End Function

    Private Shared Function Assign(Of T)(ByRef target As T, ByVal value As T) As T
        target = value
        Return value
    End Function

End Class
