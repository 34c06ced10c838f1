/* Stand-in for shell32.dll: to be written (taskbar state). */
