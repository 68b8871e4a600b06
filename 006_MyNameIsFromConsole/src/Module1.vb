Module Module1

    Sub Main()
        ' Console.ReadLine returns Nothing once input ends; string concatenation treats Nothing as
        ' empty, so the message still prints.
        Dim sFirstName As String
        Dim sSecondName As String
        Dim sHowMyNameIs As String

        'Prompts user for first name
        Console.WriteLine("Enter first name:")
        'Retrieves first name from user
        sFirstName = Console.ReadLine()
        'Prompt user for second name
        Console.WriteLine("Enter second name:")
        'Retrieves second name from user
        sSecondName = Console.ReadLine()
        'Assigns values to sHowMyNameIs
        'Uses String Concatenation to show full name
        sHowMyNameIs = "The full name for a first name of " + sFirstName + " and a second name of " + sSecondName + vbCrLf + "is " + sFirstName + " " + sSecondName + "."
        'Displays messages on console screen
        Console.WriteLine(sHowMyNameIs)
        ' The final ReadLine discards its result, so any line, even an empty one, closes the
        ' window.
        Console.WriteLine("Press Enter key to close window.")
        'Pauses the program so the user can read the data on the screen
        Console.ReadLine()
    End Sub

End Module
