Imports System.Drawing.Drawing2D
